''' <summary>
''' Keeps the latest expression error and tells listeners when one is recorded. AntlrError maps an
''' antlr exception to an ELError kind and takes the position from the recognition exception, or for
''' tree walkers from the AST node. It then stores the record and raises NotifyEvent. CustomError
''' stores a prepared record without raising the event, and ClearError resets it. Callers read
''' ELError after a parse or check to learn whether it failed.
''' </summary>
Public Class ELErrorManager
    ''' <summary>
    ''' AntlrError raises only PARSE and SEMANTIC; nothing in this class uses UNKNOWN or Format.
    ''' </summary>
    Public Enum Action
        UNKNOWN
        PARSE
        [SEMANTIC]
        Format
    End Enum

    Public Class NotifyEventArgs
        Private ReadOnly m_Action As Action
        Public Sub New(ByVal action As Action)
            m_Action = action
        End Sub

        Public ReadOnly Property [Action]() As Action
            Get
                Return m_Action
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Holds only the most recent error; each AntlrError or CustomError call overwrites it, and it
    ''' stays set until ClearError.
    ''' </summary>
    Private m_ELError As ELError

    Public ReadOnly Property ELError() As ELError
        Get
            Return m_ELError
        End Get
    End Property

    Public Sub ClearError()
        m_ELError = Nothing
    End Sub

    Public Event NotifyEvent(ByVal sender As Object, ByVal e As NotifyEventArgs)

    ''' <summary>
    ''' Raises NotifyEvent on the calling thread, so handlers finish before OnNotify returns.
    ''' </summary>
    Public Sub OnNotify(ByVal e As NotifyEventArgs)
        RaiseEvent NotifyEvent(Me, e)
    End Sub

    Public Sub CustomError(ByVal oELError As ELError)
        m_ELError = oELError
    End Sub

    ''' <summary>
    ''' Records a lexer, parser or tree-walker error as the ELError, with the kind, the token (when
    ''' the error has one) and the position, then notifies listeners (SEMANTIC for semantic errors,
    ''' PARSE for the others). A lexer error wrapped by the token stream keeps its own position.
    ''' </summary>
    Public Sub AntlrError(ByVal ex As antlr.ANTLRException)
        Dim eErr As ELError.E_ERR_TYPE
        Dim oToken As antlr.Token = Nothing
        Dim oNode As antlr.collections.AST = Nothing
        ' -1 leaves the length for ELError to derive; only an RDSemanticException supplies its
        ' own.
        Dim iLength As Integer = -1
        Dim re As antlr.RecognitionException = TryCast(ex, antlr.RecognitionException)

        If TypeOf ex Is ELCommon.RDSemanticException Then
            eErr = ELError.E_ERR_TYPE.SemanticException
            iLength = DirectCast(ex, ELCommon.RDSemanticException).getLength()
        ElseIf TypeOf ex Is antlr.SemanticException Then
            eErr = ELError.E_ERR_TYPE.SemanticException
        ElseIf TypeOf ex Is antlr.MismatchedTokenException Then
            eErr = ELError.E_ERR_TYPE.MismatchedTokenException
            oToken = DirectCast(ex, antlr.MismatchedTokenException).token
            oNode = DirectCast(ex, antlr.MismatchedTokenException).node
        ElseIf TypeOf ex Is antlr.NoViableAltException Then
            eErr = ELError.E_ERR_TYPE.NoViableAltException
            oToken = DirectCast(ex, antlr.NoViableAltException).token
            oNode = DirectCast(ex, antlr.NoViableAltException).node
        ElseIf TypeOf ex Is antlr.NoViableAltForCharException Then
            eErr = ELError.E_ERR_TYPE.NoViableAltForCharException
        ElseIf TypeOf ex Is antlr.MismatchedCharException Then
            eErr = ELError.E_ERR_TYPE.MismatchedCharException
        ElseIf TypeOf ex Is antlr.TokenStreamRecognitionException Then
            eErr = ELError.E_ERR_TYPE.TokenStreamRecognitionException
            ' The wrapped recognition exception replaces re, so the lexer's message, file, line
            ' and column are used.
            re = DirectCast(ex, antlr.TokenStreamRecognitionException).recog
        ElseIf TypeOf ex Is antlr.TokenStreamRetryException Then
            eErr = ELError.E_ERR_TYPE.TokenStreamRetryException
        ElseIf TypeOf ex Is antlr.TokenStreamIOException Then
            eErr = ELError.E_ERR_TYPE.TokenStreamIOException
        ElseIf TypeOf ex Is antlr.CharStreamIOException Then
            eErr = ELError.E_ERR_TYPE.CharStreamIOException
        Else
            ' Any other antlr exception is recorded as a token stream recognition error.
            eErr = ELError.E_ERR_TYPE.TokenStreamRecognitionException
        End If

        Dim sMessage As String = ex.Message
        Dim sSource As String = ""
        ' Line and column stay 0 unless a recognition exception or an RDAST node supplies them.
        Dim iLine As Integer = 0
        Dim iCol As Integer = 0
        If Not re Is Nothing Then
            sMessage = re.Message
            sSource = re.getFilename()
            iLine = re.getLine()
            iCol = re.getColumn()
        End If
        ' Tree-walker errors carry the node instead of a position.
        If iLine <= 0 AndAlso TypeOf oNode Is ELCommon.RDAST Then
            iLine = DirectCast(oNode, ELCommon.RDAST).getLine()
            iCol = DirectCast(oNode, ELCommon.RDAST).getCol()
        End If

        ' A zero length from an RDSemanticException is kept, because the test is >= 0.
        If iLength >= 0 Then
            m_ELError = New ELError(eErr, iLength, oToken, sMessage, sSource, iLine, iCol)
        Else
            m_ELError = New ELError(eErr, oToken, sMessage, sSource, iLine, iCol)
        End If
        OnNotify(New NotifyEventArgs(If(eErr = ELError.E_ERR_TYPE.SemanticException, Action.SEMANTIC, Action.PARSE)))
    End Sub
End Class
