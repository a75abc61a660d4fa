using System;
using System.Drawing;
using System.Windows.Forms;

namespace GardeFen.Widgets.CSControls.Controls
{
    /// <summary>
    /// A RichTextBox with a readable and settable scroll position and an underline style and
    /// colour for the selection (the expression editor underlines errors with them).
    /// </summary>
    public class AdvRichTextBox : RichTextBox
    {
        public enum UnderlineStyle
        {
            None = 0,
            Normal = 1,
            Word = 2,
            Double = 3,
            Dotted = 4,
            Dash = 5,
            DashDot = 6,
            DashDotDot = 7,
            Wavy = 8,
            Thick = 9
        }

        public enum UnderlineColor
        {
            Black = 0,
            Blue = 1,
            Cyan = 2,
            LimeGreen = 3,
            Magenta = 4,
            Red = 5,
            Yellow = 6,
            White = 7
        }

        private UnderlineStyle underlineStyle = UnderlineStyle.Normal;
        private UnderlineColor underlineColor = UnderlineColor.Black;

        /// <summary>
        /// How far the text is scrolled, in pixels: the top-left corner of the text relative to
        /// the visible area. Setting it brings the character at that corner back into view.
        /// </summary>
        public Point ScrollPosition
        {
            get
            {
                if (TextLength == 0) return Point.Empty;
                Point p = GetPositionFromCharIndex(0);
                return new Point(-p.X, -p.Y);
            }
            set
            {
                Point current = ScrollPosition;
                if (current == value || TextLength == 0) return;
                int start = SelectionStart, length = SelectionLength;
                int index = GetCharIndexFromPosition(new Point(value.X - current.X, value.Y - current.Y));
                Select(index, 0);
                ScrollToCaret();
                Select(start, length);
            }
        }

        /// <summary>
        /// The underline of the selected text. Any style other than None underlines the
        /// selection in its font; None removes the underline.
        /// </summary>
        public UnderlineStyle SelectionUnderlineStyle
        {
            get
            {
                Font f = SelectionFont ?? Font;
                return f.Underline ? underlineStyle : UnderlineStyle.None;
            }
            set
            {
                Font f = SelectionFont ?? Font;
                FontStyle style = value == UnderlineStyle.None ? f.Style & ~FontStyle.Underline : f.Style | FontStyle.Underline;
                if (value != UnderlineStyle.None) underlineStyle = value;
                if (style != f.Style) SelectionFont = new Font(f, style);
            }
        }

        /// <summary>
        /// The colour asked for the selection's underline; the underline is drawn in the text's
        /// colour.
        /// </summary>
        public UnderlineColor SelectionUnderlineColor
        {
            get { return underlineColor; }
            set { underlineColor = value; }
        }
    }
}
