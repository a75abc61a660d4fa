namespace GardeFen.ExpressionLanguage.ELRDBasic {
	using System.Collections;
	using System.IO;
	using antlr;

	/// <summary>
	/// Lexer of RDBasic expressions, written by hand (no grammar file exists) against the token
	/// numbers of RDBasicParserTokenTypes. White space and comments are returned as tokens (WS,
	/// SL_COMMENT): the parser hides them through TokenStreamHiddenTokenFilter, while syntax
	/// colouring and GetReferencedVariables read them raw. Line ends belong to the WS or
	/// SL_COMMENT token they end, since the parser hides only those two types. Keywords are
	/// matched without regard to case; an ID may hold parts in braces, e.g. {Unit Price} or _{61}.
	/// Errors are thrown as TokenStreamRecognitionException.
	/// </summary>
	public class RDBasicLexer : CharScanner, TokenStream {
		private static readonly Hashtable literals = new Hashtable(System.StringComparer.OrdinalIgnoreCase);

		static RDBasicLexer() {
			literals["NOT"] = RDBasicLexerTokenTypes.LNOT;
			literals["OR"] = RDBasicLexerTokenTypes.LOR;
			literals["AND"] = RDBasicLexerTokenTypes.LAND;
			literals["XOR"] = RDBasicLexerTokenTypes.LXOR;
			literals["ROOT"] = RDBasicLexerTokenTypes.REFROOT;
			literals["ME"] = RDBasicLexerTokenTypes.REFSELF;
			literals["ME_IDX"] = RDBasicLexerTokenTypes.REFSELFIDX;
			literals["PARENT"] = RDBasicLexerTokenTypes.REFPARENT;
			literals["PARAM"] = RDBasicLexerTokenTypes.REFPARAM;
			literals["True"] = RDBasicLexerTokenTypes.TRUE;
			literals["False"] = RDBasicLexerTokenTypes.FALSE;
		}

		public RDBasicLexer(TextReader ins) : base(ins) {
			caseSensitiveLiterals = false;
		}

		public override Token nextToken() {
			try {
				return scanToken();
			} catch (RecognitionException e) {
				throw new TokenStreamRecognitionException(e);
			} catch (IOException e) {
				throw new TokenStreamIOException(e);
			}
		}

		private Token scanToken() {
			resetText();
			char c = LA(1);
			if (c == EOF_CHAR) {
				Token eof = makeToken(Token.EOF_TYPE);
				eof.setText(null);
				return eof;
			}
			switch (c) {
			case ' ': case '\t': case '\r': case '\n': case '\f':
				while (LA(1) == ' ' || LA(1) == '\t' || LA(1) == '\r' || LA(1) == '\n' || LA(1) == '\f') consume();
				return makeToken(RDBasicLexerTokenTypes.WS);
			case '\'':
				while (LA(1) != EOF_CHAR && LA(1) != '\r' && LA(1) != '\n') consume();
				newline();
				return makeToken(RDBasicLexerTokenTypes.SL_COMMENT);
			case '"':
				return stringLiteral();
			case '=': consume(); return makeToken(RDBasicLexerTokenTypes.EQUAL);
			case '<':
				consume();
				if (LA(1) == '>') { consume(); return makeToken(RDBasicLexerTokenTypes.NOT_EQUAL); }
				if (LA(1) == '=') { consume(); return makeToken(RDBasicLexerTokenTypes.LE); }
				return makeToken(RDBasicLexerTokenTypes.LTHAN);
			case '>':
				consume();
				if (LA(1) == '=') { consume(); return makeToken(RDBasicLexerTokenTypes.GE); }
				return makeToken(RDBasicLexerTokenTypes.GTHAN);
			case '+': consume(); return makeToken(RDBasicLexerTokenTypes.PLUS);
			case '-': consume(); return makeToken(RDBasicLexerTokenTypes.MINUS);
			case '*': consume(); return makeToken(RDBasicLexerTokenTypes.STAR);
			case '/': consume(); return makeToken(RDBasicLexerTokenTypes.DIV);
			case '^': consume(); return makeToken(RDBasicLexerTokenTypes.EXP);
			case '(': consume(); return makeToken(RDBasicLexerTokenTypes.LPAREN);
			case ')': consume(); return makeToken(RDBasicLexerTokenTypes.RPAREN);
			case '[': consume(); return makeToken(RDBasicLexerTokenTypes.LBRACK);
			case ']': consume(); return makeToken(RDBasicLexerTokenTypes.RBRACK);
			case ',': consume(); return makeToken(RDBasicLexerTokenTypes.COMMA);
			case '.':
				if (char.IsDigit(LA(2))) return number();
				consume();
				return makeToken(RDBasicLexerTokenTypes.DOT);
			}
			if (char.IsDigit(c)) return number();
			if (char.IsLetter(c) || c == '_' || c == '{') return identifier();
			throw new NoViableAltForCharException(c, getFilename(), getLine(), getColumn());
		}

		/// <summary>A line end after a comment: CR LF, CR or LF.</summary>
		private void newline() {
			if (LA(1) == '\r') {
				consume();
				if (LA(1) == '\n') consume();
			} else if (LA(1) == '\n') {
				consume();
			}
		}

		/// <summary>"…" with "" standing for one quote; the token text keeps the quotes.</summary>
		private Token stringLiteral() {
			consume();
			for (;;) {
				char c = LA(1);
				if (c == EOF_CHAR)
					throw new MismatchedCharException("expecting '\"', found end of input", c, '"', getFilename(), getLine(), getColumn());
				if (c == '"') {
					if (LA(2) == '"') { consume(); consume(); continue; }
					consume();
					return makeToken(RDBasicLexerTokenTypes.STRING_LITERAL);
				}
				consume();
			}
		}

		/// <summary>Digits, with an optional fraction and exponent; either makes a REAL_LITERAL.</summary>
		private Token number() {
			bool real = false;
			while (char.IsDigit(LA(1))) consume();
			if (LA(1) == '.' && char.IsDigit(LA(2))) {
				real = true;
				consume();
				while (char.IsDigit(LA(1))) consume();
			}
			if ((LA(1) == 'e' || LA(1) == 'E')
				&& (char.IsDigit(LA(2)) || ((LA(2) == '+' || LA(2) == '-') && char.IsDigit(LA(3))))) {
				real = true;
				consume();
				if (LA(1) == '+' || LA(1) == '-') consume();
				while (char.IsDigit(LA(1))) consume();
			}
			return makeToken(real ? RDBasicLexerTokenTypes.REAL_LITERAL : RDBasicLexerTokenTypes.INTEGER_LITERAL);
		}

		/// <summary>Letters, digits, _ and {…} parts; a keyword when the whole text is one.</summary>
		private Token identifier() {
			for (;;) {
				char c = LA(1);
				if (c == '{') {
					int line0 = getLine(), col0 = getColumn();
					consume();
					while (LA(1) != '}') {
						if (LA(1) == EOF_CHAR)
							throw new MismatchedCharException("expecting '}', found end of input", EOF_CHAR, '}', getFilename(), line0, col0);
						consume();
					}
					consume();
				} else if (char.IsLetterOrDigit(c) || c == '_') {
					consume();
				} else {
					break;
				}
			}
			int ttype = RDBasicLexerTokenTypes.ID;
			object lit = literals[text.ToString()];
			if (lit != null) ttype = (int)lit;
			return makeToken(ttype);
		}
	}
}
