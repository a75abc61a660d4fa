namespace GardeFen.ExpressionLanguage.ELCommon
{
    public partial class RDAST
    {
        // Source position of the node (from its token; 0 for nodes not built from a token).
        private int line;
        private int col;
    }

    public partial class RDSemanticException
    {
        // Length of the faulty text, from the constructor.
        private int _length;
    }
}
