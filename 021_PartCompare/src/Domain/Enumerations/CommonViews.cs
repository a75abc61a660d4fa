namespace PartCompare.Domain.Enumerations
{
    /// <summary>
    /// The standard views a model is shown and reported in.
    /// </summary>
    public enum CommonViews
    {
        ISO,
        FrontView,
        TopView,
        LeftSideView,
        BackView,
        BottomView,
        RightSideView
    }
}
