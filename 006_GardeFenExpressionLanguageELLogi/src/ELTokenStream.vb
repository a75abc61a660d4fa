Imports antlr
Imports GardeFen.VisualBasic.Utility

''' <summary>
''' Wraps a token stream so that lexer errors are reported to the error manager instead of being
''' thrown.
''' </summary>
Public Class ELTokenStream
    Private ReadOnly m_TokenStream As TokenStream
    Private ReadOnly m_ELErrormanager As ELErrorManager
    Friend Sub New(ByVal oTokenStream As TokenStream _
    , ByVal oErrorManager As ELErrorManager)
        Me.m_TokenStream = oTokenStream
        Me.m_ELErrormanager = oErrorManager
    End Sub

    ' Return the next Token from the stream. When the end of the stream is reached,
    ' further calls to this method return an antlr.Token with type EOF.
    Public Function NextToken() As Token
        ' After an ANTLR error is reported, this returns Nothing. Callers must treat Nothing,
        ' as well as EOF, as the end of input.
        Try
            Return Me.m_TokenStream.nextToken()
        Catch oParseExcp As ANTLRException
            Me.m_ELErrormanager.AntlrError(oParseExcp)
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try
        Return Nothing
    End Function
End Class
