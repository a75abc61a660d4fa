/*
 * Gives each token kind its fixed integer code; RDBasicLexer stamps these on the tokens it makes
 * and the parser matches them, so a number changed here must change in RDBasicParserTokenTypes
 * too.
 */
namespace GardeFen.ExpressionLanguage.ELRDBasic {
	/// <summary>
	/// Token types of RDBasicLexer: the same numbers as RDBasicParserTokenTypes, since the parser
	/// reads the lexer's tokens directly.
	/// </summary>
	public class RDBasicLexerTokenTypes {
		/// <summary>
		/// ANTLR's Token.EOF_TYPE is 1, the type the lexer gives its end-of-input token.
		/// </summary>
		public const int EOF = 1;
		public const int NULL_TREE_LOOKAHEAD = 3;
		/// <summary>
		/// Codes 4 to 7 and 14 to 20 are the values of the lexer's keyword table, so an ID whose
		/// text matches a keyword in any case gets one of these instead of ID.
		/// </summary>
		public const int LNOT = 4;
		public const int LOR = 5;
		public const int LAND = 6;
		public const int LXOR = 7;
		public const int EQUAL = 8;
		public const int NOT_EQUAL = 9;
		public const int LTHAN = 10;
		public const int GTHAN = 11;
		public const int LE = 12;
		public const int GE = 13;
		public const int REFROOT = 14;
		public const int REFSELF = 15;
		public const int REFSELFIDX = 16;
		public const int REFPARENT = 17;
		public const int REFPARAM = 18;
		public const int TRUE = 19;
		public const int FALSE = 20;
		public const int UNARY_PLUS = 21;
		public const int UNARY_MINUS = 22;
		public const int INDEX_OP = 23;
		public const int PLUS = 24;
		public const int MINUS = 25;
		public const int STAR = 26;
		public const int DIV = 27;
		public const int EXP = 28;
		public const int ID = 29;
		public const int LPAREN = 30;
		public const int LBRACK = 31;
		public const int RBRACK = 32;
		public const int DOT = 33;
		public const int COMMA = 34;
		public const int RPAREN = 35;
		public const int INTEGER_LITERAL = 36;
		public const int REAL_LITERAL = 37;
		public const int STRING_LITERAL = 38;
		public const int WS = 39;
		public const int NEWLINE = 40;
		public const int SL_COMMENT = 41;
		public const int ESC = 42;
		public const int DECIMAL_DIGIT = 43;
		public const int EXPONENT_PART = 44;
		public const int SIGN = 45;
		public const int QUOTE = 46;
	}
}
