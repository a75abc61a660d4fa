// Written from its callers (the assembly page fills one per image resource for FormSelectImage);
// the first commit does not hold it.
using System.Drawing;

namespace GardeFen.DesignConfigAddin.Forms
{
    /// <summary>An image offered by FormSelectImage: caption, picture, tooltip and the caller's object.</summary>
    public class ImageBoxItem
    {
        public string text;
        public Image image;
        public string tooltip;
        public object tag;
    }
}
