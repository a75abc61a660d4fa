// Stand-in: the host members the drawing compare add-in (005_DrawingCompare) calls beyond the
// host's own declarations (Framework.cs, Draft.cs): the host's open-file dialog with options; implemented by
// stubs/SolidEdgeHost/More.DrawingCompare.cs.
#pragma warning disable CS1591
namespace SolidEdge.Framework.Interop
{
    public partial interface Application
    {
        /// <summary>
        /// Shows the host's open dialog with the given filter ("Name|*.ext"); returns the chosen
        /// path (also in FileName), or null when cancelled.
        /// </summary>
        object GetOpenFileNameWithOptions(uint Options, out LinksUpdateOption LinksUpdate, out string FileName,
            out DocumentAccess Access, out NotifyOption Notify, out object Reserved,
            object Filter = null, object InitialFolder = null, object DefaultExtension = null, object Title = null);
    }
}
