// Stand-in for the ANTLR 2.7 C# runtime (namespace antlr): tokens, token streams, the hidden-token
// filter and a small character-scanner base. Only the members the expression-language parts call.
using System;
using System.Collections;
using System.IO;
using System.Text;

namespace antlr
{
    /// <summary>A token: a type, its text and where it starts (line and column count from 1).</summary>
    public class Token
    {
        public const int MIN_USER_TYPE = 4;
        public const int NULL_TREE_LOOKAHEAD = 3;
        public const int INVALID_TYPE = 0;
        public const int EOF_TYPE = 1;
        public const int SKIP = -1;

        protected int type_ = INVALID_TYPE;

        public Token() { }
        public Token(int t) { type_ = t; }
        public Token(int t, string txt) { type_ = t; setText(txt); }

        public int Type { get { return type_; } set { type_ = value; } }
        public virtual int getType() { return type_; }
        public virtual void setType(int t) { type_ = t; }
        public virtual string getText() { return "<no text>"; }
        public virtual void setText(string t) { }
        public virtual int getLine() { return 0; }
        public virtual void setLine(int l) { }
        public virtual int getColumn() { return 0; }
        public virtual void setColumn(int c) { }
        public virtual string getFilename() { return null; }
        public virtual void setFilename(string name) { }

        public override string ToString()
        {
            return "[\"" + getText() + "\",<" + type_ + ">]";
        }
    }

    public class CommonToken : Token
    {
        protected int line;
        protected int col;
        protected string text;

        public CommonToken() { }
        public CommonToken(int t, string txt) { type_ = t; text = txt; }
        public CommonToken(string s) { text = s; }

        public override string getText() { return text; }
        public override void setText(string s) { text = s; }
        public override int getLine() { return line; }
        public override void setLine(int l) { line = l; }
        public override int getColumn() { return col; }
        public override void setColumn(int c) { col = c; }

        public override string ToString()
        {
            return "[\"" + getText() + "\",<" + type_ + ">,line=" + line + ",col=" + col + "]";
        }
    }

    /// <summary>A token that knows the hidden tokens (white space, comments) around it.</summary>
    public class CommonHiddenStreamToken : CommonToken
    {
        protected CommonHiddenStreamToken hiddenBefore;
        protected CommonHiddenStreamToken hiddenAfter;

        public CommonHiddenStreamToken() { }
        public CommonHiddenStreamToken(int t, string txt) : base(t, txt) { }
        public CommonHiddenStreamToken(string s) : base(s) { }

        public virtual CommonHiddenStreamToken getHiddenAfter() { return hiddenAfter; }
        public virtual CommonHiddenStreamToken getHiddenBefore() { return hiddenBefore; }
        public virtual void setHiddenAfter(CommonHiddenStreamToken t) { hiddenAfter = t; }
        public virtual void setHiddenBefore(CommonHiddenStreamToken t) { hiddenBefore = t; }
    }

    public interface TokenStream
    {
        Token nextToken();
    }

    /// <summary>
    /// Passes on the tokens of a stream, except the hidden types: those are kept off the stream and
    /// hung on the neighbouring tokens (when these are CommonHiddenStreamTokens). Discarded types
    /// are dropped.
    /// </summary>
    public class TokenStreamHiddenTokenFilter : TokenStream
    {
        protected TokenStream input;
        protected BitSetTypes hideMask = new BitSetTypes();
        protected BitSetTypes discardMask = new BitSetTypes();
        protected CommonHiddenStreamToken firstHidden;
        protected CommonHiddenStreamToken lastHiddenToken;
        protected Token lastReturned;

        public TokenStreamHiddenTokenFilter(TokenStream input) { this.input = input; }

        public virtual void hide(int m) { hideMask.add(m); }
        public virtual void discard(int ttype) { discardMask.add(ttype); }
        public virtual CommonHiddenStreamToken getInitialHiddenToken() { return firstHidden; }

        public virtual Token nextToken()
        {
            for (;;)
            {
                Token t = input.nextToken();
                if (t == null) return null;
                if (discardMask.member(t.Type)) continue;
                // Tokens that are not CommonHiddenStreamTokens pass through here without hidden
                // links. The library casts every token from its input to its hidden-stream token
                // type, so other token classes fail there.
                CommonHiddenStreamToken ht = t as CommonHiddenStreamToken;
                if (hideMask.member(t.Type))
                {
                    if (ht != null)
                    {
                        if (lastHiddenToken != null)
                        {
                            lastHiddenToken.setHiddenAfter(ht);
                            ht.setHiddenBefore(lastHiddenToken);
                        }
                        else
                        {
                            CommonHiddenStreamToken prev = lastReturned as CommonHiddenStreamToken;
                            if (prev != null) { prev.setHiddenAfter(ht); ht.setHiddenBefore(prev); }
                            else if (lastReturned == null && firstHidden == null) firstHidden = ht;
                        }
                        lastHiddenToken = ht;
                    }
                    continue;
                }
                if (ht != null && lastHiddenToken != null)
                {
                    ht.setHiddenBefore(lastHiddenToken);
                    lastHiddenToken.setHiddenAfter(ht);
                }
                lastHiddenToken = null;
                lastReturned = t;
                return t;
            }
        }

        /// <summary>A plain set of token types.</summary>
        protected class BitSetTypes
        {
            private readonly Hashtable set = new Hashtable();
            public void add(int t) { set[t] = true; }
            public bool member(int t) { return set.ContainsKey(t); }
        }
    }

    /// <summary>Buffers tokens of a stream so that a parser can look ahead, mark and rewind.</summary>
    public class TokenBuffer
    {
        protected TokenStream input;
        private readonly ArrayList queue = new ArrayList();
        private int pos;
        private int markers;

        public TokenBuffer(TokenStream input) { this.input = input; }

        private void fill(int amount)
        {
            while (queue.Count < pos + amount)
            {
                Token t = input.nextToken();
                // A stream that returns null gets an EOF_TYPE token queued here. The library
                // queues whatever the stream returns and relies on the lexer to produce its own
                // EOF token.
                if (t == null) t = new Token(Token.EOF_TYPE, null);
                queue.Add(t);
            }
        }

        public virtual void consume()
        {
            pos++;
            if (markers == 0 && pos > 64)
            {
                queue.RemoveRange(0, pos);
                pos = 0;
            }
        }

        public virtual int LA(int i) { return LT(i).Type; }

        public virtual Token LT(int i)
        {
            fill(i);
            return (Token)queue[pos + i - 1];
        }

        public virtual int mark()
        {
            markers++;
            return pos;
        }

        public virtual void rewind(int mark)
        {
            pos = mark;
            markers--;
        }

        public virtual TokenStream getInput() { return input; }
    }

    /// <summary>
    /// Base of a hand-written lexer: reads characters from a TextReader with line and column
    /// counting, and makes tokens of the class set by name with setTokenObjectClass.
    /// </summary>
    public abstract class CharScanner : TokenStream
    {
        public const char EOF_CHAR = char.MaxValue;

        protected TextReader input;
        private readonly StringBuilder lookahead = new StringBuilder();
        protected StringBuilder text = new StringBuilder();
        protected Type tokenObjectClass = typeof(CommonToken);
        protected int line = 1;
        protected int col = 1;
        protected int tokenStartLine = 1;
        protected int tokenStartColumn = 1;
        protected string filename;
        protected bool caseSensitiveLiterals = true;

        protected CharScanner(TextReader input) { this.input = input; }

        public abstract Token nextToken();

        /// <summary>The character i places ahead (1 = the next one), EOF_CHAR past the end.</summary>
        public virtual char LA(int i)
        {
            while (lookahead.Length < i)
            {
                int c = input.Read();
                if (c < 0) return EOF_CHAR;
                lookahead.Append((char)c);
            }
            return lookahead[i - 1];
        }

        /// <summary>Takes the next character into the token text and moves the position on.</summary>
        public virtual void consume()
        {
            char c = LA(1);
            if (c == EOF_CHAR) return;
            lookahead.Remove(0, 1);
            text.Append(c);
            // This stub counts lines here on every '\n' and moves a tab one column like any other
            // character. In the library, consume only advances the column, moving tabs to the next
            // tab stop, and the line goes up only when lexer rules call newline().
            if (c == '\n') { line++; col = 1; }
            else col++;
        }

        public virtual void resetText()
        {
            text.Length = 0;
            tokenStartLine = line;
            tokenStartColumn = col;
        }

        public virtual void setTokenObjectClass(string cl)
        {
            Type t = ASTFactory.FindType(cl);
            if (t == null) throw new TypeLoadException("Can't find token class " + cl);
            tokenObjectClass = t;
        }

        protected virtual Token makeToken(int t)
        {
            Token tok = (Token)Activator.CreateInstance(tokenObjectClass);
            tok.Type = t;
            // Each token gets all the text collected since resetText. The library's makeToken sets
            // only the type, line and column, and leaves the text to the generated rule code.
            tok.setText(text.ToString());
            tok.setLine(tokenStartLine);
            tok.setColumn(tokenStartColumn);
            return tok;
        }

        public virtual int getLine() { return line; }
        public virtual int getColumn() { return col; }
        public virtual string getFilename() { return filename; }
        public virtual void setFilename(string f) { filename = f; }
    }
}
