using antlr;

namespace GardeFen.ExpressionLanguage.ELCommon
{
    /// <summary>
    /// Custom semantic exception with more debug info.
    /// </summary>
    public partial class RDSemanticException : SemanticException
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="RDSemanticException"/> class.
        /// </summary>
        /// <param name="s">The exception message.</param>
        /// <param name="filename">The filename.</param>
        /// <param name="line">The line.</param>
        /// <param name="col">The col.</param>
        /// <param name="length">The length.</param>
        public RDSemanticException(string s, string filename, int line, int col, int length) : base(s, filename, line, col)
        {
            // The base exception holds only a start point, so the length is kept here to let
            // editors underline the whole faulty text.
            _length = length;
        }

        /// <summary>
        /// Gets the length.
        /// </summary>
        public int getLength()
        {
            // This is the value given at construction, unchanged and unchecked.
            return _length;
        }
    }
}
