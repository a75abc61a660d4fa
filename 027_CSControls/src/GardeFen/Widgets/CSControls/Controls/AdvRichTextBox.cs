using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace GardeFen.Widgets.CSControls.Controls
{
    /// <summary>
    /// A RichTextBox with a readable and settable scroll position and an underline style and
    /// colour for the selection (the expression editor underlines errors with them). A wavy
    /// underline is drawn over the text by the control itself, in its colour.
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
        /// The underline of the selected text. Normal and the other straight styles underline the
        /// selection in its font; Wavy draws a wave in SelectionUnderlineColor below it; None
        /// removes both.
        /// </summary>
        public UnderlineStyle SelectionUnderlineStyle
        {
            get
            {
                if (FindWave(SelectionStart, SelectionLength) >= 0) return UnderlineStyle.Wavy;
                Font f = SelectionFont ?? Font;
                return f.Underline ? underlineStyle : UnderlineStyle.None;
            }
            set
            {
                int start = SelectionStart, length = SelectionLength;
                waves.RemoveAll(w => w.Start < start + Math.Max(length, 1) && start < w.Start + w.Length);
                Font f = SelectionFont ?? Font;
                bool underline = value != UnderlineStyle.None && value != UnderlineStyle.Wavy;
                FontStyle style = underline ? f.Style | FontStyle.Underline : f.Style & ~FontStyle.Underline;
                if (value != UnderlineStyle.None) underlineStyle = value;
                if (style != f.Style) SelectionFont = new Font(f, style);
                if (value == UnderlineStyle.Wavy && length > 0) waves.Add(new Wave { Start = start, Length = length, Color = underlineColor });
                Invalidate();
            }
        }

        /// <summary>
        /// The colour of the selection's underline; a wavy underline set after it is drawn in it,
        /// a straight one in the text's colour.
        /// </summary>
        public UnderlineColor SelectionUnderlineColor
        {
            get { return underlineColor; }
            set
            {
                underlineColor = value;
                int i = FindWave(SelectionStart, SelectionLength);
                if (i >= 0) { waves[i].Color = value; Invalidate(); }
            }
        }

        private class Wave
        {
            public int Start, Length;
            public UnderlineColor Color;
        }

        private readonly List<Wave> waves = new List<Wave>();

        private int FindWave(int start, int length)
        {
            return waves.FindIndex(w => w.Start == start && w.Length == length);
        }

        protected override void OnTextChanged(EventArgs e)
        {
            waves.RemoveAll(w => w.Start + w.Length > TextLength);
            base.OnTextChanged(e);
        }

        private const int WM_PAINT = 0x000F;

        protected override void WndProc(ref Message m)
        {
            base.WndProc(ref m);
            if (m.Msg == WM_PAINT && waves.Count > 0)
            {
                using (Graphics g = CreateGraphics())
                {
                    foreach (Wave w in waves) DrawWave(g, w);
                }
            }
        }

        private void DrawWave(Graphics g, Wave w)
        {
            int lineHeight = Font.Height;
            using (var pen = new Pen(Color.FromName(w.Color.ToString())))
            {
                int i = w.Start, end = Math.Min(w.Start + w.Length, TextLength);
                while (i < end)
                {
                    // One run per line: the characters that share the first one's line.
                    Point p0 = GetPositionFromCharIndex(i);
                    int j = i + 1;
                    while (j < end && GetPositionFromCharIndex(j).Y == p0.Y) j++;
                    Point pLast = GetPositionFromCharIndex(j - 1);
                    int x1 = p0.X, x2 = j < TextLength && GetPositionFromCharIndex(j).Y == p0.Y
                        ? GetPositionFromCharIndex(j).X
                        : pLast.X + TextRenderer.MeasureText(Text.Substring(j - 1, 1), Font).Width / 2 + 2;
                    int y = p0.Y + lineHeight - 2;
                    var pts = new List<Point>();
                    for (int x = x1, k = 0; x <= x2; x += 2, k++) pts.Add(new Point(x, y + (k % 2 == 0 ? 0 : 2)));
                    if (pts.Count > 1) g.DrawLines(pen, pts.ToArray());
                    i = j;
                }
            }
        }
    }
}
