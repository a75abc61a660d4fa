// Stand-in: host members the SEER drive calculators (012 Chain, SyncBelt, VBelt and their 017
// model routines) call beside the others: AssemblyDocument.UpdateAll with its argument (the
// timing-belt relation edit passes one). Part of the CAD host stand-in SolidEdgeHost.dll.
namespace SolidEdgeHost
{
    public partial class AssemblyDocument
    {
        /// <summary>Updates the assembly; the argument (update all links as well) changes nothing here.</summary>
        public void UpdateAll(object UpdateAllLinks) => UpdateAll();
    }
}
