namespace GardeFen.ExpressionLanguage.Common
{
    // Named by the using directives of the tree walkers and token types; it holds no types.
}
