/*
 * Draws a three-lamp traffic light with red, yellow and green circles from left to right. The lit
 * lamp is filled with a diagonal gradient and the others with light gray. Init computes colors,
 * then rectangles, then brushes, because the gradient brushes depend on both. A resize recomputes
 * the rectangles and the gradient brushes. Drawing uses CreateGraphics rather than the paint
 * event's Graphics, and paintInprogress keeps OnPaint and Resize from starting Draw while it is
 * running. Each step catches and discards its own exceptions, leaving the field it was building
 * unchanged or null.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

using Drawing2D=System.Drawing.Drawing2D;

using GardeFen.VisualBasic.Utility;


namespace GardeFen.Widgets.CSControls.Semaphore
{
    public partial class Semaphore : UserControl
    {
        /// <summary>
        /// DrawCircles switches on this value to pick which single lamp is lit.
        /// </summary>
        public enum StateEnum
        {
            Green,
            Yellow,
            Red,
        }

        /// <summary>
        /// Set by CalculateRects: red is leftmost, then yellow, then green.
        /// </summary>
        private Rectangle rectGreen;
        private Rectangle rectYellow;
        private Rectangle rectRed;

        /// <summary>
        /// Brushes for lamps that are off; they don't depend on size, so they are built only once
        /// in Init.
        /// </summary>
        private SolidBrush brushRedLite;
        private SolidBrush brushYellowLite;
        private SolidBrush brushGreenLite;

        /// <summary>
        /// Gradient brushes are tied to the lamp rectangles, so Semaphore_Resize rebuilds them.
        /// </summary>
        private Drawing2D.LinearGradientBrush brushRedLinear;
        private Drawing2D.LinearGradientBrush brushYellowLinear;
        private Drawing2D.LinearGradientBrush brushGreenLinear;

        /// <summary>
        /// Each Std color is a gradient's start color; the matching Gradient color is derived from
        /// it in CalculateColors.
        /// </summary>
        private Color colorRedStd;
        private Color colorYellowStd;
        private Color colorGreenStd;

        private Color colorRedLite;
        private Color colorYellowLite;
        private Color colorGreenLite;

        private Color colorRedGradient;
        private Color colorYellowGradient;
        private Color colorGreenGradient;

        private StateEnum state;
        /// <summary>
        /// True only while Draw runs; OnPaint and Semaphore_Resize check it before drawing.
        /// </summary>
        private bool paintInprogress;

        public Semaphore()
        {
            InitializeComponent();

            // The handler is attached after InitializeComponent, so the designer's Size assignment
            // doesn't trigger it; Init sizes everything instead.
            this.Resize += new EventHandler(Semaphore_Resize);

            Init();
        }

        private void Init()
        {
            try
            {
                state = StateEnum.Green;

                // Colors and rectangles must exist before the brushes, since CreateLinearBrushes
                // reads both.
                CalculateColors();
                CalculateRects();

                CreateSolidBrushes();
                CreateLinearBrushes();
            }
            catch(Exception exp)
            {
            }
        }

        private bool _border;
        /// <summary>
        /// Only Draw reads this, so changing it shows up on the next Draw.
        /// </summary>
        public bool Border
        {
            get { return _border; }
            set { _border = value; }
        }

        public StateEnum State
        {
            get { return this.state; }

            set
            {
                // Assigning the current state does nothing; a change redraws the circles at once,
                // without Invalidate.
                if (value != this.state)
                {
                    this.state = value;
                    DrawCircles();
                }
            }
        }

        public void Draw()
        {
            try
            {
                paintInprogress = true;

                if (Border)
                    DrawBorder();

                DrawCircles();
            }
            catch(Exception exp)
            {
            }
            finally
            {
                paintInprogress = false;
            }
        }

        private void CalculateRects()
        {
            try
            {
                // Example at the designer size 148x54 with no padding: width 148, height 54,
                // diameter min(148/4=37, 43.2→43)=37, hspace (148−111)/4.0=9.25→9, vspace
                // (54−37)/2.0=8.5→8. Red then sits at x 9, yellow at 55, green at 101, all at y 8.
                int width = this.Width - this.Padding.Left - this.Padding.Right;
                int height = this.Height - this.Padding.Top - this.Padding.Bottom;

                // width / 4 is integer division; height * .8 is a double that Convert.ToInt32
                // rounds to the nearest integer.
                int diameter = Math.Min(Convert.ToInt32(width / 4), Convert.ToInt32(height * .8));
                Size sizeCircle = new Size(diameter, diameter);

                this.rectGreen.Size = sizeCircle;
                this.rectYellow.Size = sizeCircle;
                this.rectRed.Size = sizeCircle;

                // tripple the distance, since there are spaces on the ends
                int hspace = Convert.ToInt32((width - (sizeCircle.Width * 3)) / 4.0);

                int vspace = Convert.ToInt32((height - (sizeCircle.Height)) / 2.0);

                // Each later lamp starts one gap after the previous lamp's Right edge.
                this.rectRed.Location = new Point(hspace + this.Padding.Left, vspace + this.Padding.Top);
                this.rectYellow.Location = new Point(this.rectRed.Right + hspace, vspace + this.Padding.Top);
                this.rectGreen.Location = new Point(this.rectYellow.Right + hspace, vspace + this.Padding.Top);
            }
            catch(Exception exp)
            {
            }
        }

        private void CalculateColors()
        {
            try
            {
                // Green uses factor 0.5 while red and yellow use 0.2.
                colorRedStd = ColorUtility.ChangeLColor(Color.Red, 0.2f);
                colorYellowStd = ColorUtility.ChangeLColor(Color.Yellow, 0.2f);
                colorGreenStd = ColorUtility.ChangeLColor(Color.Green, 0.5f);

                colorRedLite = Color.LightGray;
                colorYellowLite = Color.LightGray;
                colorGreenLite = Color.LightGray;

                // Each gradient end color is its Std color passed through ChangeLColor with −0.5.
                colorRedGradient = ColorUtility.ChangeLColor(this.colorRedStd, -0.5f);
                colorYellowGradient = ColorUtility.ChangeLColor(this.colorYellowStd, -0.5f);
                colorGreenGradient = ColorUtility.ChangeLColor(this.colorGreenStd, -0.5f);
            }
            catch(Exception exp)
            {
            }
        }

        private void CreateSolidBrushes()
        {
            try
            {
                // lite (off) colors
                brushRedLite = new SolidBrush(colorRedLite);
                brushYellowLite = new SolidBrush(colorYellowLite);
                brushGreenLite = new SolidBrush(colorGreenLite);
            }
            catch(Exception exp)
            {
            }
        }

        private void CreateLinearBrushes()
        {
            try
            {
                // on colors
                brushRedLinear = CreateLinearBrush(this.rectRed, this.colorRedStd, this.colorRedGradient);
                brushYellowLinear = CreateLinearBrush(this.rectYellow, this.colorYellowStd, this.colorYellowGradient);
                brushGreenLinear = CreateLinearBrush(this.rectGreen, this.colorGreenStd, this.colorGreenGradient);
            }
            catch(Exception exp)
            {
            }
        }

        /// <summary>
        /// Returns null if creation throws; DrawCircle then draws nothing for that lamp.
        /// </summary>
        private Drawing2D.LinearGradientBrush CreateLinearBrush(Rectangle rect, Color primaryColor, Color secondaryColor)
        {
            Drawing2D.LinearGradientBrush retBrush = null;

            try
            {
                // unfortunately the gradiant needs to be a bigger area than the rect, 
                // otherwise the gradiant will start at the top of the rect and fade to the bottom,
                //  we need to to go diagonal

                Rectangle rectFlow = new Rectangle
                                         {
                                             Location = rect.Location,
                                             Size = new Size(Convert.ToInt32(rect.Width*1.1), Convert.ToInt32(rect.Height*1.1))
                                         };

                // Example: a 37-pixel lamp gets a 41x41 gradient area (37×1.1=40.7→41) starting at
                // the lamp's corner, angled −45 degrees.
                retBrush = new Drawing2D.LinearGradientBrush(rectFlow, primaryColor, secondaryColor, -45, true);
            }
            catch(Exception exp)
            {
            }
            return retBrush;
        }

        private void DrawCircles()
        {
            try
            {
                // Paired with ResumeLayout in finally, so layout resumes even if a draw throws.
                this.SuspendLayout();

                // Each case fills exactly one lamp with its gradient brush and the other two with
                // light gray.
                switch(state)
                {
                    case StateEnum.Green:
                    {
                        // red is least likely, so draw it first
                        DrawCircle(this.rectRed, brushRedLite);
                        DrawCircle(this.rectYellow, brushYellowLite);
                        DrawCircle(this.rectGreen, brushGreenLinear);
                    }
                        break;

                    case StateEnum.Red:
                    {
                        DrawCircle(this.rectRed, brushRedLinear);
                        DrawCircle(this.rectYellow, brushYellowLite);
                        DrawCircle(this.rectGreen, brushGreenLite);
                    }
                        break;

                    case StateEnum.Yellow:
                    {
                        DrawCircle(this.rectRed, brushRedLite);
                        DrawCircle(this.rectYellow, brushYellowLinear);
                        DrawCircle(this.rectGreen, brushGreenLite);
                    }
                        break;
                }
            }
            catch(Exception exp)
            {
            }
            finally
            {
                this.ResumeLayout();
            }
        }

        private void DrawCircle(Rectangle rect, Brush brush)
        {
            Graphics g = null;
            Pen pen = null;
            Drawing2D.GraphicsPath gPath = null;

            // A brush can be null if its creation failed, and then that lamp is skipped.
            if (brush == null)
                return;

            try
            {
                // CreateGraphics paints straight onto the window outside the paint cycle; g, gPath
                // and pen are disposed in finally.
                g = this.CreateGraphics();
                g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias;

                gPath = new Drawing2D.GraphicsPath();
                gPath.AddEllipse(rect);
                pen = new Pen(Color.Gray);

                // Fill first, then outline, so the gray edge sits on top of the fill.
                g.FillPath(brush, gPath);
                g.DrawPath(pen, gPath);
            }
            catch(Exception exp)
            {
            }
            finally
            {
                if (g != null)
                    g.Dispose();
                if (gPath != null)
                    gPath.Dispose();
                if (pen != null)
                    pen.Dispose();
            }
        }

        private void DrawBorder()
        {
            Graphics g = null;
            Drawing2D.GraphicsPath gPath = null;

            try
            {
                g = this.CreateGraphics();

                // Width − 1 and Height − 1 keep the right and bottom edges inside the client area;
                // the corner radius is 5.
                gPath = GetRoundRect(0, 0, Width - 1, Height - 1, 5);
                g.DrawPath(new Pen(Color.Gray), gPath);
            }
            catch(Exception exp)
            {
            }
            finally
            {
                if (g != null)
                    g.Dispose();
                if (gPath != null)
                    gPath.Dispose();
            }
        }

        /// <summary>
        /// Builds the outline clockwise from the top edge. Each corner arc is drawn in a
        /// radius-by-radius square at its corner, with start angles 270, 0, 90 and 180, each
        /// sweeping 90 degrees. The path joins consecutive segments, and CloseFigure joins the last
        /// arc back to the first line.
        /// </summary>
        public Drawing2D.GraphicsPath GetRoundRect(int x, int y, int width, int height, int radius)
        {
            Drawing2D.GraphicsPath gPath = new Drawing2D.GraphicsPath();

            try
            {
                gPath.AddLine(x + radius, y, x + width - radius, y);
                gPath.AddArc(x + width - radius, y, radius, radius, 270, 90);
                gPath.AddLine(x + width, y + radius, x + width, y + height - radius);
                gPath.AddArc(x + width - radius, y + height - radius, radius, radius, 0, 90);
                gPath.AddLine(x + width - radius, y + height, x + radius, y + height);
                gPath.AddArc(x, y + height - radius, radius, radius, 90, 90);
                gPath.AddLine(x, y + height - radius, x, y + radius);
                gPath.AddArc(x, y, radius, radius, 180, 90);
                gPath.CloseFigure();
            }
            catch(Exception exp)
            {
            }
            return gPath;
        }

        private void Semaphore_Resize(object sender, EventArgs e)
        {
            try
            {
                // Rectangles must be recomputed before the gradient brushes are rebuilt from them;
                // the solid brushes stay as they are.
                this.CalculateRects();
                this.CreateLinearBrushes();

                // only handle the resize here if we are not in the middle of the paint event
                if (!paintInprogress)
                {
                    // Invalidate queues a later OnPaint, and Draw paints immediately at the new
                    // size.
                    this.Invalidate();
                    Draw();
                }
            }
            catch(Exception exp)
            {
            }
        }

        /// <summary>
        /// e.Graphics is not used and base.OnPaint is not called, so handlers attached to this
        /// control's Paint event don't run.
        /// </summary>
        protected override void OnPaint(PaintEventArgs e)
        {
            try
            {
                if (!paintInprogress)
                    Draw();
            }
            catch(Exception exp)
            {
            }
        }
    }
}
