// Stand-in (CAD host): the members the drawing compare add-in (005_DrawingCompare) calls beyond the
// host's own (see stubs/SolidEdgeInterop/More.DrawingCompare.cs): the host's open dialog with
// options.
namespace SolidEdgeHost
{
    using System.Windows.Forms;
    using SEF = SolidEdge.Framework.Interop;
    using SED = SolidEdge.Draft.Interop;

    public partial class Application
    {
        /// <summary>
        /// The host's open dialog: Filter is a dialog filter ("Name|*.ext"), InitialFolder and Title
        /// are used when given. Returns the chosen path (also in FileName), or null when cancelled;
        /// the file opens as the caller then asks (read-write, links not updated, no notification).
        /// </summary>
        public object GetOpenFileNameWithOptions(uint Options, out SEF.LinksUpdateOption LinksUpdate, out string FileName,
            out SEF.DocumentAccess Access, out SEF.NotifyOption Notify, out object Reserved,
            object Filter = null, object InitialFolder = null, object DefaultExtension = null, object Title = null)
        {
            LinksUpdate = SEF.LinksUpdateOption.seLinksUpdateNone;
            Access = SEF.DocumentAccess.seReadWrite;
            Notify = SEF.NotifyOption.seNotifyNone;
            Reserved = null;
            FileName = null;
            using (var dialog = new OpenFileDialog())
            {
                if (Filter is string filter && filter.Length > 0) dialog.Filter = filter;
                if (InitialFolder is string folder && folder.Length > 0) dialog.InitialDirectory = folder;
                if (Title is string title && title.Length > 0) dialog.Title = title;
                var owner = hWnd == 0 ? null : Control.FromHandle(new System.IntPtr(hWnd));
                if (dialog.ShowDialog(owner) != DialogResult.OK) return null;
                FileName = dialog.FileName;
                return FileName;
            }
        }
    }

}
