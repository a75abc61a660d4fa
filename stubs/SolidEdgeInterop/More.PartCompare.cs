// Stand-in: declarations of the CAD host's automation members that 021_PartCompare calls and the
// other declarations lack: the PDM client object and the per-add-in event switch of the
// application, and the document status constants. Implemented in stubs/SolidEdgeHost/More.PartCompare.cs.
#pragma warning disable CS1591
namespace SolidEdge.Framework.Interop
{
    public partial interface Application
    {
        /// <summary>The host's PDM client, or null when none is connected.</summary>
        object SolidEdgeTCE { get; }
        void DisableEventsForGivenAddIn(string AddInName);
        void EnableEventsForGivenAddIn(string AddInName);
    }
}

namespace SolidEdge.Constant.Interop
{
    /// <summary>Life-cycle status of a document.</summary>
    public enum DocumentStatus
    {
        igStatusAvailable,
        igStatusInWork,
        igStatusInReview,
        igStatusReleased,
        igStatusBaselined,
        igStatusObsolete,
        igStatusUnknown
    }
}
