/*
 * The mouse handlers share m_start, m_selection and m_bDragging. Mouse down sets the anchor and a
 * zero-size selection. Each move during a drag rebuilds the selection from the anchor and repaints
 * it. Mouse up fixes the selection and ends the dialog. Points are stored in screen coordinates
 * and converted to client coordinates only for painting.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace SERecordAndPublish
{
    /// <summary>
    /// Lets the user drag a rectangle over the screen to choose the area to record. The dialog
    /// covers the whole screen half-transparently; releasing the mouse closes it with the area,
    /// Escape closes it with an empty area. GetSelRegion gives the area in screen coordinates.
    /// </summary>
    internal class RegionSelector : Form
    {
        private Point m_start;
        private Rectangle m_selection = Rectangle.Empty;
        private bool m_bDragging;

        public RegionSelector()
        {
            FormBorderStyle = FormBorderStyle.None;
            ShowInTaskbar = false;
            TopMost = true;
            StartPosition = FormStartPosition.Manual;
            // VirtualScreen spans every monitor and its origin can be negative, which is why mouse
            // points go through PointToScreen.
            Bounds = SystemInformation.VirtualScreen;
            BackColor = Color.Black;
            Opacity = 0.4;
            Cursor = Cursors.Cross;
            KeyPreview = true;
            DoubleBuffered = true;
        }

        /// <summary>
        /// Right and Bottom are exclusive edges, so Right equals Left plus Width. After Escape, or
        /// a close before any press, all four values are "0".
        /// </summary>
        public void GetSelRegion(ref string strLeft, ref string strTop, ref string strRight, ref string strBottom)
        {
            strLeft = m_selection.Left.ToString();
            strTop = m_selection.Top.ToString();
            strRight = m_selection.Right.ToString();
            strBottom = m_selection.Bottom.ToString();
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Escape)
            {
                m_selection = Rectangle.Empty;
                DialogResult = DialogResult.Cancel;
                Close();
            }
            base.OnKeyDown(e);
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            if (e.Button == MouseButtons.Left)
            {
                m_bDragging = true;
                m_start = PointToScreen(e.Location);
                m_selection = new Rectangle(m_start, Size.Empty);
            }
            base.OnMouseDown(e);
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            if (m_bDragging)
            {
                m_selection = Span(m_start, PointToScreen(e.Location));
                Invalidate();
            }
            base.OnMouseMove(e);
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            if (m_bDragging && e.Button == MouseButtons.Left)
            {
                m_bDragging = false;
                m_selection = Span(m_start, PointToScreen(e.Location));
                // A click without movement also ends here, with OK and a zero-size area.
                DialogResult = DialogResult.OK;
                Close();
            }
            base.OnMouseUp(e);
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            // Nothing is drawn until the area has both width and height; the white fill shows
            // through the form's opacity.
            if (m_bDragging && m_selection.Width > 0 && m_selection.Height > 0)
            {
                Rectangle r = RectangleToClient(m_selection);
                e.Graphics.FillRectangle(Brushes.White, r);
                e.Graphics.DrawRectangle(Pens.Red, r);
            }
        }

        /// <summary>
        /// Ordering the corners keeps width and height positive whatever the drag direction: a drag
        /// from (100,50) to (40,200) gives left 40, top 50, right 100, bottom 200.
        /// </summary>
        private static Rectangle Span(Point a, Point b)
        {
            return Rectangle.FromLTRB(Math.Min(a.X, b.X), Math.Min(a.Y, b.Y), Math.Max(a.X, b.X), Math.Max(a.Y, b.Y));
        }
    }
}
