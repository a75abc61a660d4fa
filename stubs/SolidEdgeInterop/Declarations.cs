// Stand-in: CAD host types the parts name only in declarations (fields, variables) or as enums, with
// the members the callers use. Partial, so that other files can add members.
#pragma warning disable CS1591
namespace SolidEdge.Constant.Interop
{
    public enum DocumentStatus
    {
        igStatusUnknown = 0,
        igStatusAvailable,
        igStatusInWork,
        igStatusInReview,
        igStatusReleased,
        igStatusBaselined,
        igStatusObsolete,
    }

    /// <summary>The same kinds as SolidEdge.Framework.Interop.ObjectType (the calculators name both; no file imports both).</summary>
    public enum ObjectType
    {
        igUnknownObject = 0,
        igPart = 1,
        igSubAssembly,
        igOccurrence,
        igVariable,
        igDimension,
        igFeature,
        igRelation,
        igSheet,
        igDrawingView,
        igDocument,
    }

    public enum PatternOffsetTypeConstants
    {
        seOffsetFill = 0,
        seOffsetFixed = 1,
    }
}

namespace SolidEdge.FrameworkSupport.Interop
{
    public partial interface Dimension { }
}
