' Describes which editor control to show for a constant-expression variable by pairing an
' E_EXP_CONSTTYPE kind with an optional argument. The constructor is private, so values come from
' the shared factory functions, one per kind. BROWSEFILE and TYPENAMES have overloads that carry a
' filter string, while every other factory sets Arg to an empty string. The fields are ReadOnly,
' so a value cannot change after it is built.
Namespace Enumerate

  Public Structure E_EXPCONSTTYPE
    ''' <summary>
    ''' individua il tipo della variabile contenente espressione costante del tipo "xxx.xls!File"
    ''' in modo da visualizzare il controllo per la selezione del file
    ''' </summary>
    Private ReadOnly m_type As E_EXP_CONSTTYPE
    ''' <summary>
    ''' Factory-made values never leave this Nothing. A structure declared without a factory does,
    ''' though: its Arg is Nothing and its Type holds the enum's zero value.
    ''' </summary>
    Private ReadOnly m_arg As String

    Public ReadOnly Property Type() As E_EXP_CONSTTYPE
      Get
        Return m_type
      End Get
    End Property
    Public ReadOnly Property Arg() As String
      Get
        Return m_arg
      End Get
    End Property

    ''' <summary>
    ''' Being private, this leaves BROWSEFILE and TYPENAMES as the only way to attach a non-empty
    ''' argument.
    ''' </summary>
    Private Sub New(ByVal type As E_EXP_CONSTTYPE, ByVal arg As String)
      Me.m_type = type
      Me.m_arg = arg
    End Sub

    Public Shared Function GENERIC() As E_EXPCONSTTYPE
      Dim o As New E_EXPCONSTTYPE(E_EXP_CONSTTYPE.GENERIC, "")
      Return o
    End Function
    Public Shared Function BROWSEFILE() As E_EXPCONSTTYPE
      Dim o As New E_EXPCONSTTYPE(E_EXP_CONSTTYPE.BROWSEFILE, "")
      Return o
    End Function
    ''' <summary>
    ''' The filter is stored in Arg unchecked. Passing Nothing gives an Arg of Nothing, unlike the
    ''' parameterless overload, which stores an empty string.
    ''' </summary>
    Public Shared Function BROWSEFILE(ByVal filter As String) As E_EXPCONSTTYPE
      Dim o As New E_EXPCONSTTYPE(E_EXP_CONSTTYPE.BROWSEFILE, filter)
      Return o
    End Function
    Public Shared Function BROWSEFOLDER() As E_EXPCONSTTYPE
      Dim o As New E_EXPCONSTTYPE(E_EXP_CONSTTYPE.BROWSEFOLDER, "")
      Return o
    End Function
    Public Shared Function CALENDAR() As E_EXPCONSTTYPE
      Dim o As New E_EXPCONSTTYPE(E_EXP_CONSTTYPE.CALENDAR, "")
      Return o
    End Function
    Public Shared Function COLOR() As E_EXPCONSTTYPE
      Dim o As New E_EXPCONSTTYPE(E_EXP_CONSTTYPE.COLOR, "")
      Return o
    End Function
    Public Shared Function YESNO() As E_EXPCONSTTYPE
      Dim o As New E_EXPCONSTTYPE(E_EXP_CONSTTYPE.YESNO, "")
      Return o
    End Function
    Public Shared Function UM() As E_EXPCONSTTYPE
      Dim o As New E_EXPCONSTTYPE(E_EXP_CONSTTYPE.UM, "")
      Return o
    End Function
    Public Shared Function PROFILELIST() As E_EXPCONSTTYPE
      Dim o As New E_EXPCONSTTYPE(E_EXP_CONSTTYPE.PROFILELIST, "")
      Return o
    End Function
    Public Shared Function PRINTERLIST() As E_EXPCONSTTYPE
      Dim o As New E_EXPCONSTTYPE(E_EXP_CONSTTYPE.PRINTERLIST, "")
      Return o
    End Function
    Public Shared Function HTMLTEMPLATES() As E_EXPCONSTTYPE
      Dim o As New E_EXPCONSTTYPE(E_EXP_CONSTTYPE.HTMLTEMPLATES, "")
      Return o
    End Function
    Public Shared Function TYPENAMES() As E_EXPCONSTTYPE
      Dim o As New E_EXPCONSTTYPE(E_EXP_CONSTTYPE.TYPENAMES, "")
      Return o
    End Function
    ''' <summary>
    ''' As with the BROWSEFILE overload, the filter goes into Arg exactly as given, including
    ''' Nothing.
    ''' </summary>
    Public Shared Function TYPENAMES(ByVal filter As String) As E_EXPCONSTTYPE
      Dim o As New E_EXPCONSTTYPE(E_EXP_CONSTTYPE.TYPENAMES, filter)
      Return o
    End Function
    Public Shared Function FUNCNAMES() As E_EXPCONSTTYPE
      Dim o As New E_EXPCONSTTYPE(E_EXP_CONSTTYPE.FUNCNAMES, "")
      Return o
    End Function
    Public Shared Function MUISTYLES() As E_EXPCONSTTYPE
      Dim o As New E_EXPCONSTTYPE(E_EXP_CONSTTYPE.MUISTYLES, "")
      Return o
    End Function

  End Structure

End Namespace
