using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace DrawingCompare
{
    /// <summary>
    /// Selected area on a picture.
    /// </summary>
    public class AreaSelectingEventArgs : EventArgs
    {
        /// <summary>
        /// Constructor for <see cref="AreaSelectingEventArgs"/>
        /// </summary>
        /// <param name="e"><see cref="MouseEventArgs"/> object.</param>
        /// <param name="startPoint">Strart point of the area.</param>
        public AreaSelectingEventArgs(MouseEventArgs e, Point startPoint)
        {
            MouseArgs = e;
            AreaStartPoint = startPoint;
        }

        public MouseEventArgs MouseArgs { get; set; }

        /// <summary>
        /// Stays fixed while the mouse moves, so the selected rectangle spans from here to the
        /// current mouse position.
        /// </summary>
        public Point AreaStartPoint { get; set; }
    }
}
