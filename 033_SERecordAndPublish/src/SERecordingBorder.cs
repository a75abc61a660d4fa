using System;
using System.Drawing;
using System.Windows.Forms;

namespace SERecordAndPublish
{
    /// <summary>
    /// The frame shown around the area being recorded: red while recording, yellow while paused.
    /// A borderless, topmost window whose shape is only its edge, so the area itself stays visible
    /// and clickable. Mono's X11 driver takes a Form's Region only as a clip of its painting, so
    /// there the window would cover the area: outside Windows this window is the top edge and three
    /// more windows are the other edges; they follow its visibility and colour and close with it.
    /// </summary>
    internal class SERecordingBorder : Form
    {
        private const int BorderWidth = 4;
        private readonly SERecordingBorder[] m_sides = new SERecordingBorder[0];

        public SERecordingBorder() : this(Environment.OSVersion.Platform != PlatformID.Win32NT)
        {
        }

        private SERecordingBorder(bool bSideWindows)
        {
            FormBorderStyle = FormBorderStyle.None;
            ShowInTaskbar = false;
            TopMost = true;
            StartPosition = FormStartPosition.Manual;
            BackColor = Color.Red;
            if (bSideWindows)
            {
                m_sides = new[] { new SERecordingBorder(false), new SERecordingBorder(false), new SERecordingBorder(false) };
            }
        }

        protected override CreateParams CreateParams
        {
            get
            {
                CreateParams cp = base.CreateParams;
                cp.Style |= unchecked((int)0x80000000); // WS_POPUP: on Mono's X11 driver a window that the window manager neither places nor sizes
                return cp;
            }
        }

        protected override bool ShowWithoutActivation
        {
            get { return true; }
        }

        /// <summary>Places the frame so that its outer edge is the given screen rectangle.</summary>
        public void setSize(int left, int top, int right, int bottom)
        {
            if (m_sides.Length > 0)
            {
                Bounds = Rectangle.FromLTRB(left, top, right, top + BorderWidth);
                m_sides[0].Bounds = Rectangle.FromLTRB(left, bottom - BorderWidth, right, bottom);
                m_sides[1].Bounds = Rectangle.FromLTRB(left, top, left + BorderWidth, bottom);
                m_sides[2].Bounds = Rectangle.FromLTRB(right - BorderWidth, top, right, bottom);
                return;
            }
            Bounds = Rectangle.FromLTRB(left, top, right, bottom);
            Region frame = new Region(new Rectangle(0, 0, Width, Height));
            if (Width > 2 * BorderWidth && Height > 2 * BorderWidth)
            {
                frame.Exclude(new Rectangle(BorderWidth, BorderWidth, Width - 2 * BorderWidth, Height - 2 * BorderWidth));
            }
            Region = frame;
        }

        protected override void OnVisibleChanged(EventArgs e)
        {
            base.OnVisibleChanged(e);
            foreach (SERecordingBorder side in m_sides)
            {
                side.Visible = Visible;
            }
        }

        protected override void OnBackColorChanged(EventArgs e)
        {
            base.OnBackColorChanged(e);
            foreach (SERecordingBorder side in m_sides)
            {
                side.BackColor = BackColor;
            }
        }

        protected override void OnFormClosed(FormClosedEventArgs e)
        {
            base.OnFormClosed(e);
            foreach (SERecordingBorder side in m_sides)
            {
                side.Close();
            }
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
