// Stand-in: declarations of the CAD host's automation types that the SEER model routines (017)
// name only as the types of their fields (profiles, 2D sketch elements and patterns, faces,
// pattern offsets). No member of them is called, so none is declared; partial like the other
// interop declarations, so that a later caller can add members.
#pragma warning disable CS1591
namespace SolidEdge.Part.Interop
{
    public partial interface Profile { }
    public partial interface RefAxis { }
    public partial interface Constructions { }
}

namespace SolidEdge.FrameworkSupport.Interop
{
    public partial interface Line2d { }
    public partial interface Circle2d { }
    public partial interface Arc2d { }
    public partial interface Relations2d { }
    public partial interface CircularPatterns2d { }
    public partial interface CircularPattern2d { }
    public partial interface RectangularPatterns2d { }
    public partial interface RectangularPattern2d { }
    public partial interface BSplineCurves2d { }
    public partial interface BSplineCurve2d { }
}

namespace SolidEdge.Geometry.Interop
{
    public partial interface Face { }
    public partial interface Faces { }
}
