// Stand-in for the ANTLR 2.7 C# runtime (namespace antlr): parser and tree-parser bases with
// the exception classes. Only the members the expression-language parts call.
using System;
using CAST = antlr.collections.AST;

namespace antlr
{
    /// <summary>Input state shared by a parser and its trial parses (syntactic predicates).</summary>
    public class ParserSharedInputState
    {
        protected internal TokenBuffer input;
        public int guessing = 0;
        protected internal string filename;

        /// <summary>
        /// Unlike the library, whose reset also resets the token buffer held in input, this stub
        /// clears only guessing and filename; the buffered tokens and their read position stay as
        /// they were.
        /// </summary>
        public virtual void reset()
        {
            guessing = 0;
            filename = null;
        }
    }

    public class TreeParserSharedInputState
    {
        public int guessing = 0;
    }

    public abstract class Parser
    {
        protected internal ParserSharedInputState inputState;
        protected internal string[] tokenNames;
        protected internal CAST returnAST;
        protected internal ASTFactory astFactory = null;

        protected Parser() : this(new ParserSharedInputState()) { }
        protected Parser(ParserSharedInputState state) { inputState = state; }

        public abstract void consume();
        public abstract int LA(int i);
        public abstract Token LT(int i);

        public virtual CAST getAST() { return returnAST; }
        public virtual ASTFactory getASTFactory() { return astFactory; }
        public virtual void setASTFactory(ASTFactory f) { astFactory = f; }
        public virtual string getFilename() { return inputState.filename; }
        public virtual void setFilename(string f) { inputState.filename = f; }
        public virtual string[] getTokenNames() { return tokenNames; }
        public virtual string getTokenName(int num) { return tokenNames[num]; }

        public virtual void setASTNodeClass(string cl) { astFactory.setASTNodeType(cl); }
        public virtual void setASTNodeType(string nodeType) { setASTNodeClass(nodeType); }

        public virtual void setTokenBuffer(TokenBuffer t) { inputState.input = t; }
        /// <summary>
        /// Returns the TokenBuffer itself, whereas the library's getInputState returns the
        /// ParserSharedInputState object.
        /// </summary>
        public virtual TokenBuffer getInputState() { return inputState.input; }

        public virtual int mark() { return inputState.input.mark(); }
        public virtual void rewind(int pos) { inputState.input.rewind(pos); }

        /// <summary>Consumes the next token when it has type t, else throws MismatchedTokenException.</summary>
        public virtual void match(int t)
        {
            if (LA(1) != t)
                throw new MismatchedTokenException(tokenNames, LT(1), t, false, getFilename());
            consume();
        }

        public virtual void matchNot(int t)
        {
            if (LA(1) == t)
                throw new MismatchedTokenException(tokenNames, LT(1), t, true, getFilename());
            consume();
        }

        public virtual void reportError(RecognitionException ex) { Console.Error.WriteLine(ex); }
        /// <summary>
        /// Writes the bare message, while the library's parser puts "error: " in front of it, and
        /// the file name before that when one is set.
        /// </summary>
        public virtual void reportError(string s) { Console.Error.WriteLine(s); }
    }

    /// <summary>Parser with k tokens of lookahead over a TokenBuffer.</summary>
    public class LLkParser : Parser
    {
        internal int k;

        public LLkParser(int k_) { k = k_; }
        public LLkParser(ParserSharedInputState state, int k_) : base(state) { k = k_; }
        public LLkParser(TokenBuffer tokenBuf, int k_) { k = k_; setTokenBuffer(tokenBuf); }
        public LLkParser(TokenStream lexer, int k_) { k = k_; setTokenBuffer(new TokenBuffer(lexer)); }

        public override void consume() { inputState.input.consume(); }
        public override int LA(int i) { return inputState.input.LA(i); }
        public override Token LT(int i) { return inputState.input.LT(i); }
    }

    /// <summary>Base of generated tree walkers.</summary>
    public class TreeParser
    {
        public static ASTNULLType ASTNULL = new ASTNULLType();

        protected internal CAST retTree_;
        protected internal TreeParserSharedInputState inputState;
        protected internal string[] tokenNames;
        protected internal CAST returnAST;
        protected internal ASTFactory astFactory = new ASTFactory();

        public TreeParser() { inputState = new TreeParserSharedInputState(); }

        public virtual CAST getAST() { return returnAST; }
        public virtual ASTFactory getASTFactory() { return astFactory; }
        public virtual string getTokenName(int num) { return tokenNames[num]; }
        public virtual string[] getTokenNames() { return tokenNames; }

        /// <summary>Throws MismatchedTokenException when t is missing or not of type ttype.</summary>
        protected internal virtual void match(CAST t, int ttype)
        {
            if (t == null || t == ASTNULL || t.Type != ttype)
                throw new MismatchedTokenException(tokenNames, t, ttype, false);
        }

        protected internal virtual void matchNot(CAST t, int ttype)
        {
            if (t == null || t == ASTNULL || t.Type == ttype)
                throw new MismatchedTokenException(tokenNames, t, ttype, true);
        }

        public virtual void setASTNodeClass(string nodeType) { astFactory.setASTNodeType(nodeType); }
        public virtual void setASTNodeType(string nodeType) { setASTNodeClass(nodeType); }

        public virtual void reportError(RecognitionException ex) { Console.Error.WriteLine(ex.ToString()); }
        public virtual void reportError(string s) { Console.Error.WriteLine("error: " + s); }
    }

    // ---- exceptions ----

    [Serializable]
    public class ANTLRException : Exception
    {
        public ANTLRException() { }
        public ANTLRException(string s) : base(s) { }
        public ANTLRException(string s, Exception inner) : base(s, inner) { }
    }

    [Serializable]
    public class RecognitionException : ANTLRException
    {
        public string fileName;
        public int line;
        public int column;

        public RecognitionException() : base("parsing error") { line = -1; column = -1; }
        public RecognitionException(string s) : base(s) { line = -1; column = -1; }
        public RecognitionException(string s, string fileName_, int line_, int column_) : base(s)
        {
            fileName = fileName_;
            line = line_;
            column = column_;
        }

        public virtual int getColumn() { return column; }
        public virtual int getLine() { return line; }
        public virtual string getFilename() { return fileName; }
        public virtual string getErrorMessage() { return Message; }

        public override string ToString()
        {
            string pos = (fileName ?? "") + (line >= 0 ? "(" + line + (column >= 0 ? "," + column : "") + ")" : "");
            return (pos.Length > 0 ? pos + ": " : "") + Message;
        }
    }

    [Serializable]
    public class NoViableAltException : RecognitionException
    {
        public Token token;
        public CAST node;

        public NoViableAltException(CAST t) : base("NoViableAlt", "<AST>", -1, -1) { node = t; }

        public NoViableAltException(Token t, string fileName_)
            : base("NoViableAlt", fileName_, t == null ? -1 : t.getLine(), t == null ? -1 : t.getColumn())
        {
            token = t;
        }

        public override string Message
        {
            get
            {
                if (token != null) return "unexpected token: " + (token.getText() ?? "<EOF>");
                if (node == null || node == TreeParser.ASTNULL) return "unexpected end of subtree";
                return "unexpected AST node: " + node.ToString();
            }
        }
    }

    [Serializable]
    public class MismatchedTokenException : RecognitionException
    {
        internal string[] tokenNames;
        public Token token;
        public CAST node;
        internal string tokenText = null;
        public int mismatchType;
        public int expecting;

        public MismatchedTokenException() : base("Mismatched Token: expecting any AST node", "<AST>", -1, -1) { }

        public MismatchedTokenException(string[] tokenNames_, CAST node_, int expecting_, bool matchNot)
            : base("Mismatched Token", "<AST>", -1, -1)
        {
            tokenNames = tokenNames_;
            node = node_;
            tokenText = node_ == null ? "<empty tree>" : node_.ToString();
            mismatchType = matchNot ? 2 : 1;
            expecting = expecting_;
        }

        public MismatchedTokenException(string[] tokenNames_, Token token_, int expecting_, bool matchNot, string fileName_)
            : base("Mismatched Token", fileName_, token_ == null ? -1 : token_.getLine(), token_ == null ? -1 : token_.getColumn())
        {
            tokenNames = tokenNames_;
            token = token_;
            tokenText = token_ == null ? null : token_.getText();
            mismatchType = matchNot ? 2 : 1;
            expecting = expecting_;
        }

        private string tokenName(int t)
        {
            if (tokenNames != null && t >= 0 && t < tokenNames.Length) return tokenNames[t];
            return "<" + t + ">";
        }

        public override string Message
        {
            get
            {
                string found = tokenText ?? "<EOF>";
                if (mismatchType == 2) return "expecting anything but " + tokenName(expecting) + "; got it anyway";
                return "expecting " + tokenName(expecting) + ", found '" + found + "'";
            }
        }
    }

    [Serializable]
    public class SemanticException : RecognitionException
    {
        public SemanticException(string s) : base(s) { }
        public SemanticException(string s, string fileName_, int line_, int column_) : base(s, fileName_, line_, column_) { }
    }

    [Serializable]
    public class MismatchedCharException : RecognitionException
    {
        public char foundChar;
        public int expecting;

        public MismatchedCharException(string s, char c, int expecting_, string fileName_, int line_, int column_)
            : base(s, fileName_, line_, column_)
        {
            foundChar = c;
            expecting = expecting_;
        }
    }

    [Serializable]
    public class NoViableAltForCharException : RecognitionException
    {
        public char foundChar;

        public NoViableAltForCharException(char c, string fileName_, int line_, int column_)
            : base("NoViableAlt", fileName_, line_, column_)
        {
            foundChar = c;
        }

        public override string Message
        {
            get
            {
                if (foundChar == CharScanner.EOF_CHAR) return "unexpected end of input";
                return "unexpected char: '" + foundChar + "'";
            }
        }
    }

    [Serializable]
    public class TokenStreamException : ANTLRException
    {
        public TokenStreamException() { }
        public TokenStreamException(string s) : base(s) { }
        public TokenStreamException(string s, Exception inner) : base(s, inner) { }
    }

    [Serializable]
    public class TokenStreamIOException : TokenStreamException
    {
        public System.IO.IOException io;
        public TokenStreamIOException(System.IO.IOException e) : base(e.Message, e) { io = e; }
    }

    [Serializable]
    public class TokenStreamRecognitionException : TokenStreamException
    {
        public RecognitionException recog;
        public TokenStreamRecognitionException(RecognitionException re) : base(re.Message, re) { recog = re; }
        public override string ToString() { return recog.ToString(); }
    }

    [Serializable]
    public class TokenStreamRetryException : TokenStreamException
    {
        public TokenStreamRetryException() { }
    }

    [Serializable]
    public class CharStreamException : ANTLRException
    {
        public CharStreamException(string s) : base(s) { }
    }

    [Serializable]
    public class CharStreamIOException : CharStreamException
    {
        public System.IO.IOException io;
        public CharStreamIOException(System.IO.IOException e) : base(e.Message) { io = e; }
    }
}
