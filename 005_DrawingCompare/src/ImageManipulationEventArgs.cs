/*
 * Carries one box's view (its image rectangle, zoom and control size) to other boxes; the size
 * lets ResizeImage recentre when the receiving box has a different size.
 */
using System;
using System.Drawing;

namespace DrawingCompare
{
    public class ImageManipulationEventArgs:EventArgs
    {
        public Rectangle Rectangle { get; set; }
        public double Zoom { get; set; }
        public Size ControlSize { get; set; }
        public ImageManipulationEventArgs(Rectangle rect, double zoom, Size controlSizze)
        {
            this.Rectangle = rect;
            this.Zoom = zoom;
            this.ControlSize = controlSizze;
        }
    }
}
