using System;
using System.Drawing;
using System.Windows.Forms;

namespace SERecordAndPublish
{
    /// <summary>
    /// The frame shown around the area being recorded: red while recording, yellow while paused.
    /// A borderless, topmost window whose shape is only its edge, so the area itself stays visible
    /// and clickable.
    /// </summary>
    internal class SERecordingBorder : Form
    {
        private const int BorderWidth = 4;

        public SERecordingBorder()
        {
            FormBorderStyle = FormBorderStyle.None;
            ShowInTaskbar = false;
            TopMost = true;
            StartPosition = FormStartPosition.Manual;
            BackColor = Color.Red;
        }

        protected override bool ShowWithoutActivation
        {
            get { return true; }
        }

        /// <summary>Places the frame so that its outer edge is the given screen rectangle.</summary>
        public void setSize(int left, int top, int right, int bottom)
        {
            Bounds = Rectangle.FromLTRB(left, top, right, bottom);
            Region frame = new Region(new Rectangle(0, 0, Width, Height));
            if (Width > 2 * BorderWidth && Height > 2 * BorderWidth)
            {
                frame.Exclude(new Rectangle(BorderWidth, BorderWidth, Width - 2 * BorderWidth, Height - 2 * BorderWidth));
            }
            Region = frame;
        }

        public void UpdateBorderWithRed()
        {
            BackColor = Color.Red;
            Refresh();
        }

        public void UpdateBorderWithYellow()
        {
            BackColor = Color.Yellow;
            Refresh();
        }
    }
}
