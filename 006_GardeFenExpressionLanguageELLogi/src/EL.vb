' Parses expression text into RDAST trees, type-checks them against a semantic environment,
' evaluates them against a runtime environment, and lists the variables an expression references.
' Parse and Check each keep a shared cache keyed by the raw text. Parse stores trees and Check
' stores result types, and each cache is emptied whole when it nears its size limit or when
' ClearASTCache runs. SemanticCheck normalises prefixed or braced text before calling Parse and
' then Check. EvalDirect runs Parse, Check and Eval in that order, and turns a recorded checker
' error into an exception before evaluating. GetReferencedVariables reads tokens from TokenStream
' straight off the lexer, while Parse first passes the lexer through a hidden-token filter.
Imports System.IO
Imports GardeFen.ExpressionLanguage.ELCommon
Imports GardeFen.ExpressionLanguage.ELRDBasic
Imports GardeFen.Configurator.RDFoundationModel
Imports GardeFen.VisualBasic.Utility

Public Class EL
#Region "Public Class"
#Region "Count Ref Vars"
    ''' <summary>
    ''' One referenced name with its token's column and lexer type; for a dotted pair the name is
    ''' the joined text, but Idx and Type come from the leading token.
    ''' </summary>
    Public Class VariableItem
        Public Name As String
        Public Idx As Integer
        Public Type As Integer

        Public Sub New(ByVal tk As antlr.Token, Optional ByVal CustomName As String = "")
            Me.Name = IIfStr(CustomName <> "", CustomName, tk.getText)
            Me.Idx = tk.getColumn()
            Me.Type = tk.Type
        End Sub
    End Class
#End Region
#End Region

#Region "Private Constant"
    Private Const ASTCacheMaxSize_Def As Integer = 2048
    ''' <summary>
    ''' Clearing starts once a cache holds 2046 entries, two below the 2048 initial capacity given
    ''' to each Hashtable.
    ''' </summary>
    Private Const ASTCacheThreshold_Def As Integer = ASTCacheMaxSize_Def - 2
#End Region

#Region "Private Shared members"
    ''' <summary>
    ''' Shared by all EL instances: it maps expression text to the parsed RDAST, so every caller
    ''' parsing the same text gets the same tree object.
    ''' </summary>
    Private Shared ReadOnly m_ASTRDBasicCache As New Hashtable(ASTCacheMaxSize_Def)
    ''' <summary>
    ''' Counts adds since the last ClearASTCache; the threshold clear in Parse does not reset it, so
    ''' it can exceed the number of entries held.
    ''' </summary>
    Private Shared m_ASTRDBasicCount As Long = 0
    ''' <summary>
    ''' Maps expression text to the FMType that Check computed for it; its counter follows the same
    ''' rule as the tree cache counter.
    ''' </summary>
    Private Shared ReadOnly m_ASTRDCheckerCache As New Hashtable(ASTCacheMaxSize_Def)
    Private Shared m_ASTRDCheckerCount As Long = 0
#End Region

#Region "Public"
#Region "Count Referenced variable"

    ''' <summary>
    ''' Returns ID tokens in source order, keeping duplicates. An ID token followed by
    ''' LPAREN is skipped. The sequence ID "A", DOT, ID "B" becomes one item named "A.B" at A's
    ''' column. An empty expression gives an empty list.
    ''' </summary>
    Public Function GetReferencedVariables(ByVal expr As String) As List(Of VariableItem)
        Dim lRet As New List(Of VariableItem)
        Dim lsTokens As List(Of antlr.Token) = EnumerateTokens(expr)
        Dim iState As Integer = 0
        ' Index of the last token; an empty token list makes it -1, so the loop does not run.
        Dim iTokenCount As Integer = lsTokens.Count - 1
        Dim ith As Integer

        For ith = 0 To iTokenCount
            Dim cTk As antlr.Token = lsTokens.Item(ith)
            If cTk.Type = RDBasicLexerTokenTypes.Eof Then
                Continue For
            End If
            If cTk.Type = RDBasicLexerTokenTypes.ID Then
                'Probable High Level Variable
                If ith < iTokenCount Then
                    Dim cNext As antlr.Token = lsTokens.Item(ith + 1)
                    If cNext.Type = RDBasicLexerTokenTypes.LPAREN Then
                        'Is an access to collection
                        Continue For
                    ElseIf cNext.Type = RDBasicLexerTokenTypes.DOT AndAlso ith + 1 < iTokenCount Then
                        'High Level Variable
                        Dim cProp As antlr.Token = lsTokens.Item(ith + 2)
                        ' Index ith + 2 exists because ith + 1 < iTokenCount was tested. If
                        ' this token is not an ID, control falls through and the first token
                        ' is added alone.
                        If cProp.Type = RDBasicLexerTokenTypes.ID Then
                            lRet.Add(New VariableItem(cTk, cTk.getText & "." & cProp.getText))
                            ' Worked example for A.B + C: tokens ID, DOT, ID, PLUS, ID sit at
                            ' indexes 0 to 4. At 0 "A.B" is added and ith becomes 2, Next moves it
                            ' to 3 (PLUS, ignored), and 4 adds C. For A.B.C the result is "A.B"
                            ' then "C", because the second DOT is not an ID and is passed over.
                            ith += 2
                            Continue For
                        End If
                    End If
                End If
                ' Reached for an ID that is the last token, an ID followed by anything other than
                ' LPAREN or a DOT-ID pair, and an ID whose DOT is the final token.
                lRet.Add(New VariableItem(cTk))
            End If
        Next
        Return lRet
    End Function

    ''' <summary>
    ''' Reads tokens until EOF, or until NextToken returns Nothing after a lexer error, so a lexer
    ''' error yields only the tokens before it. The error manager here is local and its record is
    ''' discarded. The stream skips the hidden-token filter that GetRDBASICParser applies.
    ''' </summary>
    Private Function EnumerateTokens(ByVal expr As String) As List(Of antlr.Token)
        Dim oErr As New ELErrorManager
        Dim oTokenStream As ELTokenStream = TokenStream(expr, oErr)
        Dim lRet As New List(Of antlr.Token)
        Dim ct As antlr.Token = oTokenStream.NextToken
        Do While Not ct Is Nothing AndAlso ct.Type <> RDBasicLexerTokenTypes.Eof
            lRet.Add(ct)
            ct = oTokenStream.NextToken
        Loop
        Return lRet
    End Function

#End Region
    ''' <summary>
    ''' Walks an AST from Parse with a new RDBasicEvalTreeWalker; the Object argument must be an
    ''' RDAST or the cast throws InvalidCastException, and any exception reaches the caller.
    ''' </summary>
    Public Function Eval(ByVal oASTIn As Object, ByVal oRuntimeEnv As FMRuntimeEnv) As FMValue
        Try
            Dim oAST As ELCommon.RDAST = DirectCast(oASTIn, ELCommon.RDAST)
            'Create the tree walker to evaluate
            Dim oRDBasicTW As New ELRDBasic.RDBasicEvalTreeWalker
            Return CType(oRDBasicTW.exprEval(oAST, oRuntimeEnv), FMValue)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Runs Parse, then Check with the type cache on, then Eval, all on a throwaway EL. A parse
    ''' error propagates unhandled from Parse. A checker error recorded in oErr becomes an exception
    ''' whose text holds the expression, an arrow, the message, and then the line and column. A type
    ''' cache hit skips the checker, so no error can be recorded for that text.
    ''' </summary>
    Public Shared Function EvalDirect(ByVal expr As String, ByVal semEnv As FMSemanticEnv, ByVal runEnv As FMRuntimeEnv) As FMValue
        Try
            Dim oEL As New EL
            Dim oFMType As FMType = Nothing
            Dim oErr As New ELErrorManager
            Dim oAstResult As RDAST = Nothing
            oAstResult = oEL.Parse(expr)
            oFMType = oEL.Check(expr, oAstResult, False, True, semEnv, oErr)
            If Not oErr.ELError Is Nothing Then
                Throw New Exception(expr & " --> " & oErr.ELError.Message & " at line  " & oErr.ELError.Line.ToString & " col " & oErr.ELError.Col.ToString)
            End If
            Return oEL.eval(oAstResult, runEnv)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' oASTResult receives the tree from Parse; it keeps the caller's value when Parse throws or
    ''' the method returns early. Antlr errors go to oELErrormanager when one is given, and the
    ''' result is then Nothing; without a manager they are dropped.
    ''' </summary>
    Public Function SemanticCheck(ByVal sText As String, ByVal oSemanticEnv As FMSemanticEnv, ByVal restrictToVarReference As Boolean, ByVal UseTypeCache As Boolean, ByVal oELErrormanager As ELErrorManager, ByRef oASTResult As Object) As FMType
        Try
10:             If sText = "" Then
            ElseIf sText.StartsWith("'") Then
20:                 If Not sText.IndexOf(vbLf) > 0 Then
                    ' A text starting with an apostrophe and holding no line feed after its first
                    ' character is typed String without parsing; empty text falls through to
                    ' Parse.
                    Return oSemanticEnv.String
                End If
            End If
            Dim oAst As ELCommon.RDAST
            Dim oFMType As FMType
            'Check If the String start with C$
30:             If sText.Length >= 2 Then
                ' C$ text becomes an empty string literal, so it parses and checks as a literal.
                ' F$, V$, T$ and E$ are replaced by two spaces, which keeps the length, so error
                ' columns still match the original text.
                Select Case sText.Substring(0, 2)
                    Case "C$"
35:                         oFMType = oSemanticEnv.String
                        sText = """"""
                    Case "F$", "V$", "T$", "E$"
40:                         sText = "  " & sText.Substring(2)
                End Select
            End If
            'serve per includere le graffe nei messaggi di errore
45:             If sText.StartsWith("{") AndAlso sText.EndsWith("}") Then
                ' Braced text is likewise reduced to an empty string literal before parsing and
                ' checking.
                oFMType = oSemanticEnv.String
                sText = """"""
            End If
100:            oAst = Parse(sText)
            oASTResult = oAst
120:            oFMType = Check(sText, oAst, restrictToVarReference, UseTypeCache, oSemanticEnv, oELErrormanager)
            ' Nothing here also covers a checker error, which Check has recorded in the manager it
            ' received.
            If oFMType Is Nothing Then
                RD_DEBUG("SemanticCheck: Null TYPE from TreeWalker: " & sText, 2)
            End If
            Return oFMType
        Catch oParseExcp As antlr.ANTLRException
            If Not oELErrormanager Is Nothing Then
                oELErrormanager.AntlrError(oParseExcp)
            End If
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try
        ' Reached only when an exception was caught, since every path through the Try returns.
        Return Nothing
    End Function

    ''' <summary>
    ''' Type of the text in the environment, read from the type cache when there; Nothing on error.
    ''' </summary>
    Public Function SemanticCheck(ByVal sText As String, ByVal oSemanticEnv As FMSemanticEnv) As FMType
        Dim oAst As Object = Nothing
        Return SemanticCheck(sText, oSemanticEnv, False, True, Nothing, oAst)
    End Function

#Region "Antlr Parser"
    ''' <summary>
    ''' The lexer reads from a StringReader over the text. CommonHiddenStreamToken objects are used
    ''' because the hidden-token filter in GetRDBASICParser attaches hidden tokens to them.
    ''' </summary>
    Private Function GetRDBASICLexer(ByVal sText As String) As RDBasicLexer
        Try
            Dim oRet As RDBasicLexer
10:             oRet = New RDBasicLexer(New System.IO.StringReader(sText))
20:             oRet.setTokenObjectClass(GetType(antlr.CommonHiddenStreamToken).FullName)
            Return oRet
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try
        Return Nothing
    End Function
    Private Function GetRDBASICParser(ByVal oRDBAsicLexer As RDBasicLexer) As ELRDBasic.RDBasicParser
        Try
            Dim oTkHidden As antlr.TokenStreamHiddenTokenFilter
10:             oTkHidden = New antlr.TokenStreamHiddenTokenFilter(oRDBAsicLexer)
            ' Token types 39 and 41 are withheld from the parser by the filter but stay attached
            ' as hidden tokens to neighbouring tokens.
            oTkHidden.hide(39)
            oTkHidden.hide(41)
            Dim oRet As ELRDBasic.RDBasicParser
50:             oRet = New ELRDBasic.RDBasicParser(oTkHidden)
            ' Makes the parser build RDAST nodes, which Parse casts the resulting tree to.
            oRet.setASTNodeClass(GetType(ELCommon.RDAST).FullName)
            Return oRet
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try
        Return Nothing
    End Function

    Public Function TokenStream(ByVal sText As String, ByVal oELErrormanager As ELErrorManager) As ELTokenStream
        Try
            If sText = "" Then
            ElseIf sText.StartsWith("'") Then
                ' An apostrophe text with no line feed past its first character gets CR LF
                ' appended before lexing; this is the same case that SemanticCheck types as String
                ' without parsing.
                If sText.IndexOf(vbLf) <= 0 Then
                    sText += vbCrLf
                End If
            End If
            ' The lexer feeds ELTokenStream directly, without the hidden-token filter, and lexer
            ' errors raised while reading are routed to oELErrormanager by NextToken.
            Dim oTkStream As New ELTokenStream(GetRDBASICLexer(sText), oELErrormanager)
            Return oTkStream
        Catch oParseExcp As antlr.ANTLRException
            oELErrormanager.AntlrError(oParseExcp)
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try
        Return Nothing
    End Function
#End Region

#Region "Public Shared Method"
    ''' <summary>
    ''' Empties both caches and resets both counters. It takes the same locks as the adds in
    ''' Parse and Check.
    ''' </summary>
    Public Shared Sub ClearASTCache()
        SyncLock m_ASTRDBasicCache.SyncRoot
            m_ASTRDBasicCache.Clear()
            m_ASTRDBasicCount = 0
        End SyncLock
        SyncLock m_ASTRDCheckerCache.SyncRoot
            m_ASTRDCheckerCache.Clear()
            m_ASTRDCheckerCount = 0
        End SyncLock
    End Sub
#End Region

    Public Function Parse(ByVal sText As String) As ELCommon.RDAST
        Dim oAst As ELCommon.RDAST = Nothing
        ' A cache hit returns the shared tree at once; this read takes no lock.
        oAst = DirectCast(m_ASTRDBasicCache.Item(sText), ELCommon.RDAST)
        If Not oAst Is Nothing Then
            Return oAst
        End If
        RD_DEBUG(">>> Start AntLr parsing for: %1", 3, sText)

        Dim oLexer As RDBasicLexer = GetRDBASICLexer(sText)
        Dim oParser As RDBasicParser = GetRDBASICParser(oLexer)
        ' Parses one expression. Antlr errors propagate out of Parse to the caller, and a failed
        ' parse caches nothing.
        oParser.expr()
        oAst = CType(oParser.getAST(), ELCommon.RDAST)

        'Cache
        If Not oAst Is Nothing Then
            SyncLock m_ASTRDBasicCache.SyncRoot
                'Clean the cache if too large!
                If m_ASTRDBasicCache.Count >= ASTCacheThreshold_Def Then
                    m_ASTRDBasicCache.Clear()
                    RD_DEBUG("Cleared AST Cache (2K entries)")
                End If
                ' Another thread may have added the same text since the unlocked read, so the key
                ' is tested again to avoid the ArgumentException that Hashtable.Add raises on a
                ' duplicate.
                If Not m_ASTRDBasicCache.ContainsKey(sText) Then
                    m_ASTRDBasicCache.Add(sText, oAst)
                    m_ASTRDBasicCount += 1
                End If
            End SyncLock
        End If

        RD_DEBUG("<<< End AntLr parsing.", 3)
        Return oAst
    End Function

    ''' <summary>
    ''' Type-cache reads happen only when UseTypeCache is set and RestrictToReference is not.
    ''' Writes happen even without UseTypeCache, unless RestrictToReference is set or the text
    ''' is "Me". Entries are keyed by text alone, so a hit returns the type from whichever
    ''' semantic environment first checked that text.
    ''' </summary>
    Private Function Check(ByVal sText As String, ByVal oAST As ELCommon.RDAST, ByVal RestrictToReference As Boolean, ByVal UseTypeCache As Boolean, ByVal semEnv As FMSemanticEnv, ByRef oELErrorManager As ELErrorManager) As FMType
        Dim oRet As FMType = Nothing
        ' Because the parameter is ByRef, a caller that passes a variable holding Nothing gets
        ' this new manager back.
        If oELErrorManager Is Nothing Then oELErrorManager = New ELErrorManager
        If UseTypeCache AndAlso Not RestrictToReference Then
            oRet = DirectCast(m_ASTRDCheckerCache.Item(sText), FMType)
            If Not oRet Is Nothing Then
                Return oRet
            End If
        End If
        RD_DEBUG(">>> Start AntLr checking for: %1", 3, sText)
        Try
            Dim tw As New ELRDBasic.RDBasicSemanticCheckTreeWalker
            ' A checker antlr error is recorded and leaves oRet as Nothing, so nothing is cached;
            ' other exceptions are rethrown.
            oRet = CType(tw.exprCheck(oAST, semEnv, RestrictToReference), FMType)
        Catch epExcp As antlr.ANTLRException
            oELErrorManager.AntlrError(epExcp)
        Catch ex As Exception
            Throw ex
        End Try
        If Not oRet Is Nothing Then
            'Cache result
            If Not RestrictToReference AndAlso Not IsSameString(sText, "Me") Then
                SyncLock m_ASTRDCheckerCache.SyncRoot
                    'Clean the cache if too large!
                    If m_ASTRDCheckerCache.Count >= ASTCacheThreshold_Def Then
                        m_ASTRDCheckerCache.Clear()
                        OutputDebugString("RDCFusion: Cleared AST Cache (2K entries)")
                    End If
                    If Not m_ASTRDCheckerCache.ContainsKey(sText) Then
                        m_ASTRDCheckerCache.Add(sText, oRet)
                        m_ASTRDCheckerCount += 1
                    End If
                End SyncLock
            End If
        End If

        RD_DEBUG("<<< End AntLr checking.", 3)
        Return oRet
    End Function
#End Region


End Class
