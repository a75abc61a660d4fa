// Stand-in: CAD host types the parts name only in declarations (fields, variables) or as enums, with
// the members the callers use; written from the callers. Partial, so that other files can add members.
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
    public partial interface Line2d { }
    public partial interface Arc2d { }
    public partial interface Circle2d { }
    public partial interface BSplineCurve2d { }
    public partial interface BSplineCurves2d { }
    public partial interface CircularPattern2d { }
    public partial interface CircularPatterns2d { }
    public partial interface RectangularPattern2d { }
    public partial interface RectangularPatterns2d { }
    public partial interface Relations2d { }
    public partial interface Dimension { }
}

namespace SolidEdge.Geometry.Interop
{
    public partial interface Face { }
    public partial interface Faces { }
}

namespace SolidEdge.Part.Interop
{
    public partial interface RefAxis { }
    public partial interface Constructions { }
}
