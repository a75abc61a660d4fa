// One image resource as FormSelectImage shows it (the assembly page fills one per image resource).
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
