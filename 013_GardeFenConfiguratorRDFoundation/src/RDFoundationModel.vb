' Describes one parameter of a foundation-model method: its name, type name, direction, UI texts,
' enum choices and visibility and default expressions. All of these are set in the constructor,
' and most can be changed later through Set methods. GetAllowedExpType combines the type, found
' through a semantic environment, with the direction to pick one of several shared arrays of
' expression kinds. Enum choices are value/text pairs that are searched linearly in either
' direction. Each model object derives from FMElement, which stamps the instance with a key from a
' process-wide counter.
Imports GardeFen.Configurator.RDAppContext
Imports GardeFen.VisualBasic.Utility

''' <summary>Class of parameters for the Method as defined in a Foundation Metodology</summary>
Public Class FMParDef
    Inherits FMElement
    Private m_ParName As String
    Private m_TypeRDName As String
    Private m_Direction As GlobalsRD.Enumerate.E_PAR_DEF_DIR
    Private m_Label As String
    Private m_Description As String
    Private m_PanelName As String
    Private m_UIEditConstantType As GlobalsRD.Enumerate.E_EXPCONSTTYPE
    Private m_UIVisible As SFMExp
    ''' <summary>
    ''' Never Nothing after construction, because the constructor substitutes an empty array, so
    ''' HasEnumValues and the enum lookups read Length and iterate without a null check.
    ''' </summary>
    Private ReadOnly m_UIEnumValues As SFMUIEnumVal()
    Private m_UseDataFile As Boolean
    Private m_Tag As String
    Private m_UIDefaultValue As SFMExp

    Public ReadOnly Property UseDataFile As Boolean
        Get
            Return m_UseDataFile
        End Get
    End Property

    Public WriteOnly Property SetUseDataFile As Boolean
        Set(value As Boolean)
            m_UseDataFile = value
        End Set
    End Property

    Public ReadOnly Property ParName As String
        Get
            Return m_ParName
        End Get
    End Property

    Public Sub SetParName(name As String)
        m_ParName = name
    End Sub

    Public ReadOnly Property TypeRDName As String
        Get
            Return m_TypeRDName
        End Get
    End Property

    Public Sub SetTypeRDName(typeName As String)
        m_TypeRDName = typeName
        ' Clears the cached IsStringType result so the next read recomputes it; without this the
        ' answer for the old type name would persist.
        _IsStringType = Nothing
    End Sub

    ''' <summary>
    ''' Holds a boxed Boolean once computed, or Nothing for not yet computed; typing it as Object
    ''' lets the unset state differ from False.
    ''' </summary>
    Private _IsStringType As Object = Nothing

    Public ReadOnly Property IsStringType As Boolean
        Get
            If _IsStringType IsNot Nothing Then
                Return CBool(_IsStringType)
            End If

            ' The match ignores case, so "String" and "STRING" give True, while "Str" or "String2"
            ' give False.
            _IsStringType = m_TypeRDName.ToLowerInvariant() = "string"

            Return CBool(_IsStringType)
        End Get
    End Property

    Public ReadOnly Property Direction As GlobalsRD.Enumerate.E_PAR_DEF_DIR
        Get
            Return m_Direction
        End Get
    End Property

    Public Sub SetDirection(value As GlobalsRD.Enumerate.E_PAR_DEF_DIR)
        m_Direction = value
    End Sub

    Public ReadOnly Property Label As String
        Get
            Return m_Label
        End Get
    End Property

    Public Sub SetLabel(label As String)
        m_Label = label
    End Sub

    Public ReadOnly Property Description As String
        Get
            Return m_Description
        End Get
    End Property

    Public Sub SetDescription(description As String)
        m_Description = description
    End Sub

    Public ReadOnly Property PanelName As String
        Get
            Return m_PanelName
        End Get
    End Property

    Public Sub SetPanelName(panel As String)
        m_PanelName = panel
    End Sub
    Public ReadOnly Property Tag As String
        Get
            Return m_Tag
        End Get
    End Property

    Public Sub SetTag(value As String)
        m_Tag = value
    End Sub

    Public ReadOnly Property EditConstantType As GlobalsRD.Enumerate.E_EXPCONSTTYPE
        Get
            Return m_UIEditConstantType
        End Get
    End Property

    Public Sub SetEditConstantType(value As GlobalsRD.Enumerate.E_EXPCONSTTYPE)
        m_UIEditConstantType = value
    End Sub

    Public ReadOnly Property UIVisible As SFMExp
        Get
            Return m_UIVisible
        End Get
    End Property

    Public ReadOnly Property UIDefaultValue As SFMExp
        Get
            Return m_UIDefaultValue
        End Get
    End Property

    Public ReadOnly Property HasEnumValues As Boolean
        Get
            Return m_UIEnumValues.Length > 0
        End Get
    End Property

    ''' <summary>
    ''' Returns the text of the first pair whose value matches, so later duplicates are never
    ''' reached. An unknown value yields "", which looks the same as an entry whose text is empty.
    ''' </summary>
    Public Function GetUIEnumText(val As Integer) As String
        For Each tmpEnumText As SFMUIEnumVal In m_UIEnumValues

            If tmpEnumText.Val = val Then Return tmpEnumText.Text

        Next

        Return ""
    End Function

    ''' <summary>
    ''' The reverse of GetUIEnumText: the first exact text match wins, and -1 means no match, which
    ''' is ambiguous if -1 is itself an enum value.
    ''' </summary>
    Public Function GetUIEnumVal(text As String) As Integer
        For Each tmpEnumText As SFMUIEnumVal In m_UIEnumValues

            If tmpEnumText.Text = text Then Return tmpEnumText.Val

        Next

        Return -1
    End Function

    Public Function GetAllUIEnumText() As String()
        If m_UIEnumValues.Length = 0 Then Return New String() {}
        Dim arrayResult As String() = New String(m_UIEnumValues.Length - 1) {}

        For i As Integer = 0 To m_UIEnumValues.Length - 1 Step +1
            arrayResult(i) = m_UIEnumValues(i).Text
        Next

        Return arrayResult
    End Function

    Public Function GetAllUIEnumValues() As SFMUIEnumVal()
        ' Returns the stored array itself, not a copy, so replacing an element through the result
        ' changes what this parameter reports.
        Return m_UIEnumValues
    End Function

    ''' <summary>
    ''' These shared arrays are returned as-is by GetAllowedExpType to every instance, so callers
    ''' must treat them as read-only.
    ''' </summary>
    Private Shared ReadOnly _AllowedExpTypeForIn As GlobalsRD.Enumerate.E_EXP_TYPE() = {GlobalsRD.Enumerate.E_EXP_TYPE.GENERIC_EXP, GlobalsRD.Enumerate.E_EXP_TYPE.EXTERN_OBJ}
    Private Shared ReadOnly _AllowedExpTypeForInOut As GlobalsRD.Enumerate.E_EXP_TYPE() = {GlobalsRD.Enumerate.E_EXP_TYPE.GENERIC_EXP, GlobalsRD.Enumerate.E_EXP_TYPE.EXTERN_OBJ}
    Private Shared ReadOnly _AllowedExpTypeForOut As GlobalsRD.Enumerate.E_EXP_TYPE() = {GlobalsRD.Enumerate.E_EXP_TYPE.LVALUE_EXP}
    Private Shared ReadOnly _AllowedExpTypeForStringEnum As GlobalsRD.Enumerate.E_EXP_TYPE() = {GlobalsRD.Enumerate.E_EXP_TYPE.GENERIC_EXP, GlobalsRD.Enumerate.E_EXP_TYPE.EXTERN_OBJ}
    Private Shared ReadOnly _AllowedExpTypeEmpty As GlobalsRD.Enumerate.E_EXP_TYPE() = {}
    Private Shared ReadOnly _AllowedExpTypeForComplexTypePar As GlobalsRD.Enumerate.E_EXP_TYPE() = {GlobalsRD.Enumerate.E_EXP_TYPE.GENERIC_EXP, GlobalsRD.Enumerate.E_EXP_TYPE.LVALUE_EXP}
    Private Shared ReadOnly _AllowedExpTypeForComplexTypeForIn As GlobalsRD.Enumerate.E_EXP_TYPE() = {GlobalsRD.Enumerate.E_EXP_TYPE.GENERIC_EXP, GlobalsRD.Enumerate.E_EXP_TYPE.EXTERN_OBJ}
    Private Shared ReadOnly _AllowedExpTypeForUndefinedTypePar As GlobalsRD.Enumerate.E_EXP_TYPE() = {GlobalsRD.Enumerate.E_EXP_TYPE.GENERIC_EXP, GlobalsRD.Enumerate.E_EXP_TYPE.EXTERN_OBJ}

    ''' <summary>
    ''' Enum choices decide first: a string-typed enum allows generic or external-object
    ''' expressions, and any other enum allows none. Otherwise the direction decides. Out allows
    ''' only LVALUE_EXP and in/out allows generic or external. For in, a RECORD type allows generic
    ''' or external, a COMPLEX type allows generic or lvalue, and any other or unknown type allows
    ''' generic or external.
    ''' </summary>
    Public Function GetAllowedExpType(semEnv As FMSemanticEnv) As GlobalsRD.Enumerate.E_EXP_TYPE()
        Try
50:
            ' The lookup runs before the enum check, although only the DIR_IN branch uses the
            ' result, and there a Nothing result counts as an undefined type.
            Dim t As FMType = semEnv.LookupType(Me.TypeRDName)
            If Me.HasEnumValues Then
                If Me.IsStringType Then
                    Return _AllowedExpTypeForStringEnum
                Else
                    Return _AllowedExpTypeEmpty
                End If
            End If

200:
            Select Case Me.Direction
                Case GlobalsRD.Enumerate.E_PAR_DEF_DIR.DIR_IN
                    If t Is Nothing Then
                        Return _AllowedExpTypeForUndefinedTypePar
                    Else
                        Select Case t.subType
                            Case GlobalsRD.Enumerate.TypeRD.E_SUBTYPE.RECORD
                                Return _AllowedExpTypeForComplexTypeForIn

                            Case GlobalsRD.Enumerate.TypeRD.E_SUBTYPE.COMPLEX
                                Return _AllowedExpTypeForComplexTypePar

                            Case Else
                                Return _AllowedExpTypeForIn
                        End Select
                    End If

                Case GlobalsRD.Enumerate.E_PAR_DEF_DIR.DIR_IN_OUT
                    Return _AllowedExpTypeForInOut

                Case GlobalsRD.Enumerate.E_PAR_DEF_DIR.DIR_OUT
                    Return _AllowedExpTypeForOut

            End Select

        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")

        End Try

        ' Reached when the direction matches none of the three cases, or if the error handler
        ' returns instead of throwing.
        Return _AllowedExpTypeForUndefinedTypePar

    End Function

    Public Sub New(parName As String,
                   typeRDName As String,
                   direction As GlobalsRD.Enumerate.E_PAR_DEF_DIR,
                   label As String,
                   description As String,
                   panelName As String,
                   uiEditCostantType As GlobalsRD.Enumerate.E_EXPCONSTTYPE,
                   uivisible As SFMExp,
                   uiEnumValues As SFMUIEnumVal(),
                   useDataFile As Boolean,
                   uiDefaultValue As SFMExp,
                   Optional tag As String = "")
        m_ParName = parName
        m_TypeRDName = typeRDName
        m_Direction = direction
        m_Label = label
        m_Description = description
        m_PanelName = panelName
        m_Tag = tag

        ' The two-character text \n becomes a line break. Real tabs are first rewritten to \t and
        ' every \t is then expanded, so both end up as four spaces.
        If m_Description <> "" Then
            m_Description = m_Description.Replace("\n", vbCrLf)
            m_Description = m_Description.Replace(vbTab, "\t")
            m_Description = m_Description.Replace("\t", "    ")
        End If

        m_UIEditConstantType = uiEditCostantType

        ' An empty visibility expression is replaced by the true constant, so the parameter
        ' defaults to visible.
        If uivisible.Equals(SFMExp.EmptyConstant()) Then
            m_UIVisible = SFMExp.TrueConstant()
        Else
            m_UIVisible = uivisible
        End If

        If uiEnumValues Is Nothing Then
            m_UIEnumValues = New SFMUIEnumVal() {}
        Else
            m_UIEnumValues = uiEnumValues
        End If

        m_UseDataFile = useDataFile

        If uiDefaultValue.Equals(SFMExp.EmptyConstant()) Then
            m_UIDefaultValue = SFMExp.EmptyConstant()
        Else
            m_UIDefaultValue = uiDefaultValue
        End If
    End Sub
End Class

''' <summary>
''' An immutable pair that links an integer enum value to its display text.
''' </summary>
Public Structure SFMUIEnumVal
    Private ReadOnly m_Val As Integer
    Private ReadOnly m_Text As String

    Public Sub New(val As Integer, text As String)
        m_Val = val
        m_Text = text
    End Sub

    Public ReadOnly Property Val As Integer
        Get
            Return m_Val
        End Get
    End Property

    Public ReadOnly Property Text As String
        Get
            Return m_Text
        End Get
    End Property
End Structure

''' <summary>Root class for all object of the OM</summary>
<Serializable()>
Public MustInherit Class FMElement
    ''' <summary>
    ''' Shared by every FMElement subclass, so keys stay unique across all model objects until
    ''' ResetKeyCounter runs.
    ''' </summary>
    Private Shared m_KeyCounter As Long = 0
    Private ReadOnly m_FMKey As String

    ''' <summary>
    ''' After a reset, new objects reuse keys such as "FMK:1" that older objects may still hold.
    ''' </summary>
    Public Shared Sub ResetKeyCounter()
        m_KeyCounter = 0
    End Sub

    Public ReadOnly Property FMKey As String
        Get
            Return m_FMKey
        End Get
    End Property

    ''' <summary>
    ''' Increments before composing the key, so the first object after a reset gets "FMK:1" and the
    ''' next gets "FMK:2"; the key never changes afterwards.
    ''' </summary>
    Public Sub New()
        m_KeyCounter += 1
        m_FMKey = "FMK:" & m_KeyCounter
    End Sub
End Class
