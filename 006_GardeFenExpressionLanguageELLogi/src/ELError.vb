' Holds one immutable error record from the expression lexer, parser or checker: its kind, the
' offending token, the raw message, the source name, and the line and column. The user-facing
' message is derived from the kind and the token when the record is built. The highlighted length
' is either derived in the same way or supplied by the caller. ELErrorManager builds these records
' from antlr exceptions and picks the constructor by whether it has an explicit length.
Imports antlr

Public Class ELError
    ''' <summary>
    ''' Kinds follow the antlr exception types that ELErrorManager distinguishes; AntlrError never
    ''' produces MaximumCharExceed, whose message is fixed.
    ''' </summary>
    Public Enum E_ERR_TYPE As Short
        CharStreamIOException = 1
        MismatchedCharException = 2
        MismatchedTokenException = 3
        NoViableAltException = 4
        NoViableAltForCharException = 5
        SemanticException = 6
        TokenStreamIOException = 7
        TokenStreamRecognitionException = 8
        TokenStreamRetryException = 9
        MaximumCharExceed = 10
    End Enum


    Private ReadOnly m_Token As Token
    Private ReadOnly m_Err As E_ERR_TYPE
    ''' <summary>
    ''' Number of characters the error spans; -1 is never stored, since every branch of GetErrLength
    ''' assigns a value.
    ''' </summary>
    Private ReadOnly m_ErrLength As Integer
    Private ReadOnly m_Message As String
    Private ReadOnly m_InternalMessage As String

    Private ReadOnly m_Source As String
    Private ReadOnly m_Line As Integer
    Private ReadOnly m_Col As Integer
    Private ReadOnly m_Length As Integer

    Public Sub New(ByVal Err As E_ERR_TYPE _
    , ByVal Token As Token _
    , ByVal InternalMessage As String _
    , ByVal Source As String _
    , ByVal Line As Integer _
    , ByVal Col As Integer)
        Me.m_Err = Err
        Me.m_Token = Token
        Me.m_InternalMessage = InternalMessage
        Me.m_Source = Source
        Me.m_Line = Line
        Me.m_Col = Col
        ' GetMessage and GetErrLength read Err and Token, so both fields must be assigned before
        ' these calls.
        Me.m_Message = GetMessage()
        Me.m_ErrLength = GetErrLength()
    End Sub

    Public Sub New(ByVal Err As E_ERR_TYPE _
    , ByVal ErrLength As Integer _
    , ByVal Token As Token _
    , ByVal InternalMessage As String _
    , ByVal Source As String _
    , ByVal Line As Integer _
    , ByVal Col As Integer)
        Me.m_Err = Err
        Me.m_Token = Token
        Me.m_InternalMessage = InternalMessage
        Me.m_Source = Source
        Me.m_Line = Line
        Me.m_Col = Col
        ' The caller's length is kept as given, zero included; only the message is derived.
        Me.m_ErrLength = ErrLength
        Me.m_Message = GetMessage()
    End Sub

    Public ReadOnly Property Token() As Token
        Get
            Return m_Token
        End Get
    End Property

    Public ReadOnly Property Err() As E_ERR_TYPE
        Get
            Return m_Err
        End Get
    End Property
    Public ReadOnly Property ErrLength() As Integer
        Get
            Return m_ErrLength
        End Get
    End Property
    Public ReadOnly Property Message() As String
        Get
            Return m_Message
        End Get
    End Property
    Public ReadOnly Property InternalMessage() As String
        Get
            Return m_InternalMessage
        End Get
    End Property

    Public ReadOnly Property Source() As String
        Get
            Return m_Source
        End Get
    End Property
    Public ReadOnly Property Line() As Integer
        Get
            Return m_Line
        End Get
    End Property
    Public ReadOnly Property Col() As Integer
        Get
            Return m_Col
        End Get
    End Property

    ''' <summary>
    ''' Mismatched and unexpected tokens name the token text when it exists, MaximumCharExceed has
    ''' fixed text, and every other kind passes InternalMessage through unchanged.
    ''' </summary>
    Private Function GetMessage() As String
        Dim sMessage As String = ""


        Select Case Err
            Case E_ERR_TYPE.MismatchedTokenException
                If Not Me.Token Is Nothing AndAlso Not Me.Token.getText Is Nothing Then
                    sMessage = "Wrong token found: " & Me.Token.getText
                Else
                    sMessage = "Wrong token found"
                End If

            Case E_ERR_TYPE.NoViableAltException
                If Not Me.Token Is Nothing AndAlso Not Me.Token.getText Is Nothing Then
                    sMessage = "Unexpected token found: " & Me.Token.getText
                ElseIf Not Me.Token Is Nothing Then
                    Select Case Me.Token.Type
                        Case 1
                            sMessage = "Unexptected EOF"
                        Case Else

                    End Select

                Else
                    sMessage = "Unexpected token found"
                End If

            Case E_ERR_TYPE.MaximumCharExceed
                sMessage = "Maximum Char Exceed"

            Case Else
                sMessage = Me.m_InternalMessage
        End Select

        Return sMessage
    End Function

    ''' <summary>
    ''' Example: a mismatched token with text "foo" gives 3 and a token with empty text gives 0,
    ''' while a missing token or missing text, and every other kind, give 1.
    ''' </summary>
    Private Function GetErrLength() As Integer
        Dim iLength As Integer = -1
        Select Case Err
            Case E_ERR_TYPE.MismatchedTokenException
                If Not Me.Token Is Nothing AndAlso Not Me.Token.getText Is Nothing Then
                    iLength = Me.Token.getText.Length()
                Else
                    iLength = 1
                End If

            Case E_ERR_TYPE.NoViableAltException
                If Not Me.Token Is Nothing AndAlso Not Me.Token.getText Is Nothing Then
                    iLength = Me.Token.getText.Length()
                Else
                    iLength = 1
                End If
            Case E_ERR_TYPE.MaximumCharExceed
                iLength = 1
            Case Else
                iLength = 1
        End Select
        Return iLength
    End Function
End Class
