// Stand-in: declarations of the CAD host's automation members that 021_PartCompare calls and the
// other declarations lack: the PDM client object and the per-add-in event switch of the
// application. Implemented in stubs/SolidEdgeHost/More.PartCompare.cs.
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
