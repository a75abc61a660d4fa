' Models a named field with a description, a visibility flag, an options string and a default
' expression, plus a type that can come from one of two sources. The constructor always builds an
' internal FMType from the external type name; UseInternalType then picks which source TypeName
' and FormattedUITypeName report. Setters are plain methods beside read-only properties, so each
' value can be replaced after construction independently of the others.
Imports GardeFen.VisualBasic.Utility
Imports GardeFen.Configurator.RDAppContext

<Serializable()>
Public Class FMField
    Inherits FMElement

    Private m_name As String
    Private m_desc As String

    ' Precedentemente veniva utilizzata per mantenere il tipo della variabile sottostante 
    ' per altri scopi, è inutile e verrà fatta sparire non appena qualche altro metodo richiederà 
    ' la modifica di moltissimi file
    ' Rimane sicuramente utile la UseInternalType, infatti ad esempio da un Model reference esterno 
    ' è possibile estrarre tutte le info disponibili solo dando un nome senza info sulla tipologia
    Private m_externalTypeName As String

    Private m_internalType As FMType
    Private m_useInternalType As Boolean
    ''' <summary>
    ''' The tagged form "$C$" is what SFMExp parses as a constant with empty text, so a new field
    ''' starts with an empty constant as its default until SetDeafultExp replaces it.
    ''' </summary>
    Private m_default_exp As String = "$C$"

    ' Indica se il campo è visibile o meno
    Private m_bHidden As Boolean

    ' Opzioni associate al campo  separate da "|"
    Private m_Options As String


    Public ReadOnly Property Name() As String
        Get
            Return m_name
        End Get
    End Property

    Public Sub SetName(ByVal value As String)
        m_name = value
    End Sub

    Public ReadOnly Property Desc() As String
        Get
            Return m_desc
        End Get
    End Property

    Public Sub SetDesc(ByVal value As String)
        m_desc = value
    End Sub

    Public ReadOnly Property Options As String
        Get
            Return m_Options
        End Get
    End Property

    Public Sub SetOptions(ByVal value As String)
        m_Options = value
    End Sub

    ''' <summary>
    ''' Concatenates the raw text with no separator inserted, so a caller adding a second option has
    ''' to supply the "|" itself.
    ''' </summary>
    Public Sub AddOptions(ByVal value As String)
        m_Options &= value
    End Sub


    Public ReadOnly Property Hidden() As Boolean
        Get
            Return m_bHidden
        End Get
    End Property

    Public ReadOnly Property DefaultExp() As String
        Get
            Return m_default_exp
        End Get
    End Property

    Public Sub SetDeafultExp(ByVal exp As String)
        m_default_exp = exp
    End Sub

    Public Sub SetHidden(ByVal value As Boolean)
        m_bHidden = value
    End Sub

    ''' <summary>
    ''' Reads the internal FMType's Name when the flag is set, otherwise the stored external name,
    ''' which can be Nothing if the constructor received Nothing. If the internal type is Nothing,
    ''' the exception goes to ErrHandlerRaise, and String.Empty is returned only if that handler
    ''' returns.
    ''' </summary>
    Public ReadOnly Property TypeName() As String
        Get
            Try
                If m_useInternalType Then Return m_internalType.Name
                Return m_externalTypeName
            Catch ex As Exception
                VBNetUtility.ErrHandlerRaise(ex, "")
            End Try
            Return String.Empty
        End Get
    End Property

    Public ReadOnly Property ExternalTypeName() As String
        Get
            Return m_externalTypeName
        End Get
    End Property

    Public Sub SetExternalTypeName(ByVal sTypeName As String)
        Try
            m_externalTypeName = sTypeName
        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")
        End Try
    End Sub

    Public Sub New(ByVal name As String, ByVal sExternalTypeName As String, ByVal bUseInternalType As Boolean)
        m_name = name
        ' Matching ignores case and treats Nothing as "", so "Double" maps to Float, "INTEGER" to
        ' SignedInteger, and any other text, Nothing included, falls through to UnicodeString.
        Select Case If(sExternalTypeName Is Nothing, "", sExternalTypeName).ToLowerInvariant()
            Case "integer"
                m_internalType = FMType.NewBaseType("", True, GlobalsRD.Enumerate.TypeRD.E_BASETYPE.SignedInteger)
            Case "double"
                m_internalType = FMType.NewBaseType("", True, GlobalsRD.Enumerate.TypeRD.E_BASETYPE.Float)
            Case Else
                'String and/or other options
                m_internalType = FMType.NewBaseType("", True, GlobalsRD.Enumerate.TypeRD.E_BASETYPE.UnicodeString)
        End Select
        m_useInternalType = bUseInternalType
        ' Keeps the argument exactly as passed, not the lowered text used for matching, so
        ' TypeName returns the caller's original casing.
        m_externalTypeName = sExternalTypeName
        m_Options = String.Empty
    End Sub

    Public Property UseInternalType() As Boolean
        Get
            Return m_useInternalType
        End Get
        Set(ByVal value As Boolean)
            m_useInternalType = value
        End Set
    End Property

    Public ReadOnly Property InternalType() As FMType
        Get
            Return m_internalType
        End Get
    End Property

    ''' <summary>
    ''' Replaces the FMType built by the constructor; TypeName and FormattedUITypeName read it only
    ''' while UseInternalType is True.
    ''' </summary>
    Public Sub SetInternalType(ByVal type As FMType)
        Try
100:            m_internalType = type
        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")
        End Try
    End Sub

    Public ReadOnly Property FormattedUITypeName() As String
        Get
            ' There is no Try block here, so an exception from a Nothing internal type reaches the
            ' caller instead of going to ErrHandlerRaise.
            If m_useInternalType Then Return m_internalType.FormattedUITypeName
            Return m_externalTypeName
        End Get
    End Property

End Class
