using antlr;

namespace GardeFen.ExpressionLanguage.ELCommon
{
    /// <summary>
    /// Custom AST class with more debug info.
    /// </summary>
    public partial class RDAST : CommonASTWithHiddenTokens
    {
        /// <summary>
        /// Initializes the specified token.
        /// </summary>
        /// <param name="tok">The tok.</param>
        public override void initialize(Token tok)
        {
            // The base call must run first so the node takes its type and text from the token
            // before the position is copied.
            base.initialize(tok);
            // Position is copied from the token because the tree node outlives the token stream,
            // so errors can still point to source.
            line = tok.getLine();
            col = tok.getColumn();
        }

        /// <summary>
        /// Gets the line.
        /// </summary>
        public int getLine()
        {
            return line;
        }

        /// <summary>
        /// Gets the column.
        /// </summary>
        public int getCol()
        {
            return col;
        }

        /// <summary>
        /// Sets the line.
        /// </summary>
        /// <param name="line">The line.</param>
        public void setLine(int line)
        {
            this.line = line;
        }

        /// <summary>
        /// Sets the column.
        /// </summary>
        /// <param name="col">The col.</param>
        public void setCol(int col)
        {
            this.col = col;
        }
        
        /// <summary>
        /// Initializes a new instance of the <see cref="RDAST"/> class.
        /// </summary>
        public RDAST()
        {
            // Zero marks a node not built from a token; the setters let such nodes take a position
            // from another node.
            line = 0;
            col = 0;
        }
    }
}
