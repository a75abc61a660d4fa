/*
 * Reads screen resolution from a control's Graphics object and gives text-entry controls the
 * system window color. Each DPI query creates a Graphics object and disposes it in a finally
 * block, even when reading the resolution throws.
 */
using System.Drawing;
using System.Windows.Forms;

namespace GardeFen.ExpressEngine.Forms
{
    internal static class GraphicUtil
    {
        public static float GetDPI(Control control)
        {
            Graphics g = control.CreateGraphics();
            try
            {
                return g.DpiX;
            }
            finally
            {
                g.Dispose();
            }
        }

        public static SizeF GetDPISize(Control control)
        {
            Graphics g = control.CreateGraphics();
            try
            {
                float dpix = g.DpiX;
                float dpiy = g.DpiY;
                return new SizeF(dpix, dpiy);
            }
            finally
            {
                g.Dispose();
            }
        }
    }
}

namespace GardeFen.ExpressEngine.Utility
{
    internal static class Utility
    {
        /// <summary>
        /// Walks the control tree recursively. TextBox and ComboBox get an explicit BackColor
        /// rebuilt from the Window color's ARGB value. Only other controls that have children are
        /// descended into, so controls nested inside a TextBox or ComboBox are never visited.
        /// </summary>
        public static void ThemeControlFix(Control parent)
        {
            int window_argb = SystemColors.Window.ToArgb();

            foreach (Control c in parent.Controls)
            {
                if (c as TextBox != null)
                {
                    c.BackColor = Color.FromArgb(window_argb);
                }
                else if (c as ComboBox != null)
                {
                    c.BackColor = Color.FromArgb(window_argb);
                }
                else if (c.HasChildren) ThemeControlFix(c);
            }
        }
    }
}
