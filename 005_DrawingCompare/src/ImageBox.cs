/*
 * Shows one bitmap scaled by m_zoom and placed at m_bRect, the image's rectangle in control
 * coordinates, with fit, wheel and drag zoom, panning and zoom-to-area. The mouse handlers choose
 * an action from the button, the PressedKey set by the host and the mode flags. They then raise
 * ImageManipulation or AreaSelecting, so the host can copy the same view onto other boxes through
 * ChangeImagePapameters or SelectArea. Painting goes through an off-screen bitmap built by
 * UpdateBuffer, which must be rebuilt whenever the control is resized. WriteErrorMessage replaces
 * the image with text and blocks mouse input until DeleteImage runs.
 */
using System;
using System.Drawing;
using System.Drawing.Text;
using System.Windows.Forms;

namespace DrawingCompare
{
    public class ImageBox : PictureBox
    {
        /// <summary>
        /// Upper bound for m_zoom; zoomIn and zoomToArea refuse to go past it.
        /// </summary>
        private const double MAX_ZOOM = 23;
        public const float TEXT_SIZE = 10f;
        /// <summary>
        /// The zoom that fit produced when Fit(true) or RecalculateImageParameters last ran;
        /// zoomOut never goes below it.
        /// </summary>
        private double m_defZoom;
        /// <summary>
        /// True while the image sits at its fitted size, so repeated zoom-out steps do not refit
        /// each time.
        /// </summary>
        private bool m_isOriginalSize;
        private bool m_isAreaSelecting;
        private bool m_isErrorMessageEnabled;
        private Point m_mouseDown;
        private Bitmap m_uiImage;
        private Rectangle m_bRect;
        /// <summary>
        /// Off-screen buffer and its Graphics; both are null when the control has zero width or
        /// height.
        /// </summary>
        private Bitmap m_bitmap;
        private Graphics m_graphics;
        /// <summary>
        /// Offset from the image corner to the cursor at the start of a pan.
        /// </summary>
        private Point m_panPoint;
        private Point m_areaStart;
        private Point m_areaEnd;
        private Point m_previouseMousePosition;
        /// <summary>
        /// Press location that anchors drag zoom.
        /// </summary>
        private Point m_zoomPoint;
        /// <summary>
        /// The parent captured on press and cleared on release; a non-null value means a press is
        /// in progress.
        /// </summary>
        private Control m_currentMovedControl = null;
        /// <summary>
        /// The last view sent to or received from other boxes; ResizeImage reuses it, and null
        /// means the next resize refits.
        /// </summary>
        private ImageManipulationEventArgs resizeParameters = null;
        public event EventHandler<AreaSelectingEventArgs> AreaSelecting;
        public event EventHandler<ImageManipulationEventArgs> ImageManipulation;

        public Bitmap UserImage
        {
            get { return m_uiImage; }
        }

        public bool IsZoomEnabled { get; set; }

        public bool IsPanEnabled { get; set; }

        public bool IsMouseDown { get; set; }

        public bool IsZoomAreaEnabled { get; set; }

        public bool IsZoomAreaInvoker { get; set; }

        public Keys PressedKey { get; set; }

        /// <summary>
        /// A step of 0.1 makes each zoom change about a tenth of the current zoom.
        /// </summary>
        private double m_zoom = 1.0;
        private double m_zoomStep = 0.1;
        public ImageBox()
        {
            DoubleBuffered = true;
            m_areaEnd = new Point();
            m_areaStart = new Point();
        }

        [System.ComponentModel.Browsable(true)]
        public override Font Font
        {
            get
            {
                return base.Font;
            }
            set
            {
                base.Font = value;
            }
        }

        /// <summary>
        /// Wheel zoom works only once the box has focus, which OnMouseHover gives it when an image
        /// is shown.
        /// </summary>
        protected override void OnMouseWheel(MouseEventArgs e)
        {
            if (Focused && UserImage != null && !m_isErrorMessageEnabled)
            {
                zoom(e);
            }
            base.OnMouseWheel(e);
        }

        protected override void OnMouseHover(EventArgs e)
        {
            if (UserImage != null)
            {
                Focus();
            }
            base.OnMouseHover(e);
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            if (UserImage == null || m_isErrorMessageEnabled)
            {
                return;
            }
            m_currentMovedControl = Parent;
            m_zoomPoint = e.Location;
            m_previouseMousePosition = e.Location;
            // Middle button with ShiftKey pans, and middle button with Menu (Alt) starts an area
            // selection. A plain left press does whichever of pan or area selection is enabled,
            // checking pan first.
            if (e.Button == MouseButtons.Middle && PressedKey == Keys.ShiftKey)
            {
                IsMouseDown = true;
                if (IsPanEnabled)
                {
                    m_mouseDown = e.Location;
                    startPan(e.X, e.Y);
                }
            }
            else if (e.Button == MouseButtons.Middle && PressedKey == Keys.Menu)
            {
                IsMouseDown = true;
                if (IsZoomAreaEnabled)
                {
                    m_isAreaSelecting = true;
                    m_areaStart.X = e.X;
                    m_areaStart.Y = e.Y;
                    // -1 marks the end point as unset, so zoomToArea ignores a press that is
                    // released without moving.
                    m_areaEnd.X = -1;
                    m_areaEnd.Y = -1;
                    IsZoomAreaInvoker = true;
                }
            }
            else if (e.Button == MouseButtons.Left  && PressedKey != Keys.Menu && PressedKey != Keys.ShiftKey)
            {
                IsMouseDown = true;
                if (IsPanEnabled)
                {
                    m_mouseDown = e.Location;
                    startPan(e.X, e.Y);
                }
                else if (IsZoomAreaEnabled)
                {
                    m_isAreaSelecting = true;
                    m_areaStart.X = e.X;
                    m_areaStart.Y = e.Y;
                    m_areaEnd.X = -1;
                    m_areaEnd.Y = -1;
                    IsZoomAreaInvoker = true;
                }
            }
            base.OnMouseDown(e);
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            // Moves outside the client area are ignored, which stops a drag once the cursor leaves
            // the box.
            if (e.X < 0 || e.X > Width || e.Y < 0 || e.Y > Height)
            {
                return;
            }
            // Ignores moves when the parent has changed since the press.
            if(m_currentMovedControl != null && m_currentMovedControl != Parent)
            {
                return;
            }
            if (UserImage == null || m_isErrorMessageEnabled)
            {
                return;
            }
            if (e.Button == MouseButtons.Middle && PressedKey == Keys.ShiftKey)
            {
                if (IsPanEnabled)
                {
                    pan(e.X, e.Y);
                    if (IsMouseDown && ImageManipulation != null)
                    {
                        resizeParameters = new ImageManipulationEventArgs(m_bRect, m_zoom, Size);
                        ImageManipulation(this, resizeParameters);
                    }
                }
            }
            else if (e.Button == MouseButtons.Middle && PressedKey == Keys.Menu)
            {
                if (m_isAreaSelecting)
                {
                    selectArea(e);
                    if (IsZoomAreaInvoker)
                    {
                        if (AreaSelecting != null)
                        {
                            AreaSelecting(this, new AreaSelectingEventArgs(e, m_areaStart));
                        }
                    }
                }
            }
            else if (e.Button == MouseButtons.Middle && PressedKey == Keys.ControlKey)
            {
                zoom(e);
            }
            else if (e.Button == MouseButtons.Left && PressedKey != Keys.Menu &&
                PressedKey != Keys.ShiftKey || m_currentMovedControl != null)
            {
                if (IsPanEnabled)
                {
                    pan(e.X, e.Y);
                    if (IsMouseDown && ImageManipulation != null)
                    {
                        resizeParameters = new ImageManipulationEventArgs(m_bRect, m_zoom, Size);
                        ImageManipulation(this, resizeParameters);
                    }
                }
                else if (m_isAreaSelecting)
                {
                    selectArea(e);
                    if (IsZoomAreaInvoker)
                    {
                        if (AreaSelecting != null)
                        {
                            AreaSelecting(this, new AreaSelectingEventArgs(e, m_areaStart));
                        }
                    }
                }
                else if (IsZoomEnabled)
                {
                    zoom(e);
                }
            }
            base.OnMouseMove(e);
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            if (UserImage == null || m_isErrorMessageEnabled)
            {
                return;
            }
            m_currentMovedControl = null;
            // On release the selection is applied; zoomToArea only resets the points when no
            // usable rectangle was drawn.
            if (e.Button == MouseButtons.Left || e.Button == MouseButtons.Middle && PressedKey == Keys.Menu)
            {
                IsMouseDown = false;
                if (IsZoomAreaEnabled)
                {
                    Rectangle rect = calculateRectangle(m_areaStart, m_areaEnd);
                    zoomToArea(rect);
                    if (ImageManipulation != null)
                    {
                        resizeParameters = new ImageManipulationEventArgs(m_bRect, m_zoom, Size);
                        ImageManipulation(this, resizeParameters);
                    }
                    IsZoomAreaInvoker = false;
                }
            }
            base.OnMouseUp(e);
        }

        //Draw on screen
        protected override void OnPaint(PaintEventArgs pe)
        {
            if (m_graphics != null && UserImage != null)
            {
                // Clears the invalidated area of the buffer, draws the image at m_bRect into it,
                // then copies the buffer to the screen in one step.
                using (Brush br = new SolidBrush(BackColor))
                {
                    m_graphics.FillRectangle(br, pe.ClipRectangle.X, pe.ClipRectangle.Y,
                        pe.ClipRectangle.Width, pe.ClipRectangle.Height);
                }
                m_graphics.DrawImage(m_uiImage, m_bRect);
                render(pe.Graphics);
                // The selection overlay is drawn straight onto the screen graphics, over the
                // buffer copy, with a half-transparent highlight fill.
                if (IsZoomAreaEnabled)
                {
                    Rectangle rect = getViewRectangel();
                    using (Brush brush = new SolidBrush(Color.FromArgb(128, SystemColors.Highlight)))
                    {
                        pe.Graphics.FillRectangle(brush, rect);
                    }
                    using (Pen pen = new Pen(SystemColors.Highlight))
                    {
                        pe.Graphics.DrawRectangle(pen, rect);
                    }
                }
            }
        }

        /// <summary>
        /// Rebuilds the buffer for the current size. With stored view parameters it keeps the image
        /// size and shifts the image by half the change in control size, so the same point stays
        /// centred: a box grown from 400 to 500 pixels wide moves X from 10 to 60. Without stored
        /// parameters it refits.
        /// </summary>
        public void ResizeImage()
        {
            UpdateBuffer();
            if (resizeParameters != null)
            {
                double newXPos = resizeParameters.Rectangle.X + (Width - resizeParameters.ControlSize.Width) / 2;
                double newYPos = resizeParameters.Rectangle.Y + (Height - resizeParameters.ControlSize.Height) / 2;
                m_bRect = new Rectangle((int)newXPos, (int)newYPos, resizeParameters.Rectangle.Width, resizeParameters.Rectangle.Height);               
                Refresh();
            }
            else
            {
                fit();
            }
        }

        /// <summary>
        /// The box keeps the bitmap reference, and DeleteImage later disposes it; the background
        /// defaults to white.
        /// </summary>
        public void SetImage(Bitmap image, Color? background = null)
        {
            BackColor = background.HasValue ? background.Value : Color.White;
            m_uiImage = image;
            ResizeImage();
            Refresh();
        }

        /// <summary>
        /// Refits the image and records the fitted zoom as the new zoom-out floor in m_defZoom.
        /// </summary>
        public void RecalculateImageParameters()
        {
            if(m_uiImage != null)
            {
                m_bRect = new Rectangle(0, 0, (int)(m_uiImage.Width*m_zoom), (int)(m_uiImage.Height * m_zoom));
                m_zoom = 1d;
                fit();
                m_defZoom = m_zoom;
            }
        }

        /// <summary>
        /// Also clears the error state and the stored view, so the next image starts fitted and
        /// accepts mouse input again.
        /// </summary>
        public void DeleteImage()
        {
            if (m_uiImage != null)
            {
                m_isErrorMessageEnabled = false;
                m_uiImage.Dispose();
                m_uiImage = null;
                resizeParameters = null;
                BackColor = SystemColors.Control;
                Refresh();
            }
        }

        public void UpdateBuffer()
        {
            createDoubleBuffer();
        }

        public void ZoomToSelectedArea()
        {
            Rectangle rect = calculateRectangle(m_areaStart, m_areaEnd);
            zoomToArea(rect);
        }

        /// <summary>
        /// Mirrors a selection made in another box, using that box's start point and this mouse
        /// position.
        /// </summary>
        public void SelectArea(AreaSelectingEventArgs e)
        {
            m_areaStart = e.AreaStartPoint;
            selectArea(e.MouseArgs);
        }

        /// <summary>
        /// Clearing resizeParameters makes the next ResizeImage refit instead of reusing an old
        /// view.
        /// </summary>
        public void Fit(bool sizechanged = false)
        {
            fit();
            if (sizechanged)
            {
                m_defZoom = m_zoom;
            }
            resizeParameters = null;
        }

        /// <summary>
        /// Adopts another box's rectangle and zoom and stores them so ResizeImage keeps this view;
        /// any pending area selection is dropped.
        /// </summary>
        public void ChangeImagePapameters(ImageManipulationEventArgs e)
        {
            m_bRect = e.Rectangle;
            m_zoom = e.Zoom;
            resizeParameters = e;
            if(m_defZoom != m_zoom)
            {
                m_isOriginalSize = false;
            }
            if (IsZoomAreaEnabled)
            {
                resetAreaPoints();
            }
            Refresh();
        }

        /// <summary>
        /// Draws the message centred in a bitmap the size of the control and shows it; the flag
        /// blocks zoom, pan and selection until DeleteImage runs.
        /// </summary>
        public void WriteErrorMessage(string message, bool isOneImage)
        {
            m_isErrorMessageEnabled = true;
            Bitmap errorImage = new Bitmap(Width, Height);
            using (Graphics gr = Graphics.FromImage(errorImage))
            {
                Font f = null;
                StringFormat format = new StringFormat();
                format.Alignment = StringAlignment.Center;
                format.LineAlignment = StringAlignment.Center;
                if (isOneImage)
                {
                    f = new Font(Font.FontFamily, TEXT_SIZE);
                }
                else
                {
                    f = new Font(Font.FontFamily, TEXT_SIZE);
                }
                gr.TextRenderingHint = TextRenderingHint.AntiAlias;
                gr.DrawString(message, f, System.Drawing.Brushes.Black, new RectangleF(0, 0, errorImage.Width, errorImage.Height), format);
            }
            SetImage(errorImage, SystemColors.Control);
        }

        /// <summary>
        /// Normalises the two corner points, so dragging up or left still gives a positive width
        /// and height.
        /// </summary>
        private Rectangle getViewRectangel()
        {
            return new Rectangle(Math.Min(m_areaStart.X, m_areaEnd.X), Math.Min(m_areaStart.Y, m_areaEnd.Y),
                            Math.Abs(m_areaEnd.X - m_areaStart.X), Math.Abs(m_areaEnd.Y - m_areaStart.Y));
        }

        private void resetAreaPoints()
        {
            m_areaEnd.X = -1;
            m_areaEnd.Y = -1;
            m_areaStart.X = -1;
            m_areaStart.Y = -1;
        }

        private void selectArea(MouseEventArgs e)
        {
            m_areaEnd.X = e.X;
            m_areaEnd.Y = e.Y;
            Refresh();
        }

        /// <summary>
        /// rect is in screen coordinates from calculateRectangle. A selection needs a set end point
        /// and must be larger than 5 by 5 pixels; otherwise it is just cleared.
        /// </summary>
        private void zoomToArea(Rectangle rect)
        {
            if (m_areaEnd.X > 0 && m_areaEnd.Y > 0 && rect.Width > 5 && rect.Height > 5)
            {
                m_isAreaSelecting = false;
                m_isOriginalSize = false;
                //Get current position of viewport on screen
                Point scrPoint = this.PointToScreen(this.Parent.Parent.Location);
                //Calculate relative position of selected rectangle on viewport
                int newXPos = rect.X - scrPoint.X;
                int newYPos = rect.Y - scrPoint.Y;
                //Calculate startind point for zoom
                int x = (int)((invertValue(m_bRect.X) + newXPos) / m_zoom);
                int y = (int)((invertValue(m_bRect.Y) + newYPos) / m_zoom);
                //Calculate width and height of selected rectangle
                int width = rect.Width;
                int height = rect.Height;
                if (m_zoom != 1)
                {
                    width = Convert.ToInt32(rect.Width / m_zoom);
                    height = Convert.ToInt32(rect.Height / m_zoom);
                }
                //X-Y coordinates calculates according to selected image
                double xCalculate = (double)Width / width;
                double yCalculate = (double)Height / height;
                //Use min value of calculated image to fit while zooming
                double xRatio = Math.Min(xCalculate, yCalculate);
                // Example: an 800 by 600 box and a selection covering 200 by 100 image pixels give
                // ratios 4 and 6, so 4 is used and the whole selection fits. A ratio at or above
                // MAX_ZOOM leaves the view unchanged.
                if (xRatio < MAX_ZOOM)
                {
                    setZoom(m_areaStart, xRatio);
                    width = (int)(width * xRatio);
                    height = (int)(height * xRatio);
                    //It is occured when rectangle size is smaller than viewport size
                    int centerX = 0, centerY = 0;
                    if (width < Width)
                    {
                        centerX = (Width - width) / 2;
                    }
                    if (height < Height)
                    {
                        centerY = (Height - height) / 2;
                    }
                    // Places image point (x, y) at the view's corner and adds the centring offset;
                    // in the example above, 100 image pixels become 400 on screen, so centerY is
                    // 100.
                    m_bRect.X = invertValue((int)(x * xRatio)) + centerX;
                    m_bRect.Y = invertValue((int)(y * xRatio)) + centerY;
                }
                resetAreaPoints();
            }
            else
            {
                resetAreaPoints();
            }
            Refresh();
        }

        /// <summary>
        /// Sets the zoom and resizes m_bRect around the given point; zoomToArea then overwrites the
        /// position.
        /// </summary>
        private void setZoom(Point cursorLocation, double z)
        {
            m_zoom = z;
            Point V1 = pointToOrigin(cursorLocation, (int)(((double)m_uiImage.Width) * m_zoom), (int)(((double)m_uiImage.Height) * m_zoom));
            m_bRect = new Rectangle(V1.X, V1.Y, (int)(((double)m_uiImage.Width) * m_zoom), (int)(((double)m_uiImage.Height) * m_zoom));
        }

        /// <summary>
        /// Keeps the grab offset from startPan: with the image at X 50 and a press at 120 the
        /// offset is 70, so moving to 200 puts X at 130.
        /// </summary>
        private void pan(int x, int y)
        {
            //Get drawing rectangle start points
            m_bRect.X = x - m_panPoint.X;
            m_bRect.Y = y - m_panPoint.Y;
            Refresh();
        }

        private void startPan(int x, int y)
        {
            if (m_uiImage != null)
            {
                m_panPoint.X = x - m_bRect.X;
                m_panPoint.Y = y - m_bRect.Y;
            }
        }

        /// <summary>
        /// For a left or middle drag with zoom enabled, moving down zooms in around the press
        /// point. Otherwise, as with the wheel, a negative Delta zooms in around the cursor. Either
        /// way the new view is announced to listeners.
        /// </summary>
        private void zoom(MouseEventArgs e)
        {
            if (IsZoomEnabled && (e.Button == MouseButtons.Left || e.Button == MouseButtons.Middle) ?
                e.Y > m_previouseMousePosition.Y :
                e.Delta < 0)
            {
                zoomIn(IsZoomEnabled && (e.Button == MouseButtons.Left || e.Button == MouseButtons.Middle) ?
                    m_zoomPoint : e.Location);
            }
            else
            {
                zoomOut(IsZoomEnabled && (e.Button == MouseButtons.Left || e.Button == MouseButtons.Middle) ?
                    m_zoomPoint : e.Location);
            }
            if (ImageManipulation != null)
            {
                resizeParameters = new ImageManipulationEventArgs(m_bRect, m_zoom, Size);
                ImageManipulation(this, resizeParameters);
            }
            m_previouseMousePosition = e.Location;
        }

        private void zoomIn(Point cursorLocation)
        {
            //Calculate zoom step
            double zoomStep = m_zoomStep * m_bRect.Width / m_uiImage.Width;
            // The step is 0.1 times the ratio of displayed width to image width, so it grows with
            // zoom: at zoom 2 the step is about 0.2 and the next zoom about 2.2.
            if ((m_zoom + zoomStep) > MAX_ZOOM)
            {
                return;
            }
            //Set point on cursor while zooming in
            Point V1;
            m_zoom = m_zoom + zoomStep;
            m_isOriginalSize = false;
            V1 = pointToOrigin(cursorLocation, (int)(((double)m_uiImage.Width) * m_zoom), (int)(((double)m_uiImage.Height) * m_zoom));
            m_bRect = new Rectangle(V1.X, V1.Y, (int)(((double)m_uiImage.Width) * m_zoom), (int)(((double)m_uiImage.Height) * m_zoom));
            Refresh();
        }

        private void zoomOut(Point cursorLocation)
        {
            //Calculate zoom step
            double zoomStep = (m_zoomStep) * m_bRect.Width / m_uiImage.Width;
            //Zooming out below the default zoom is blocked
            if ((m_zoom - zoomStep) > m_defZoom)
            {
                m_zoom = m_zoom - zoomStep;
                //Set point on cursor while zooming out
                Point V1 = pointToOrigin(cursorLocation, (int)(((double)m_uiImage.Width) * m_zoom), (int)(((double)m_uiImage.Height) * m_zoom));
                m_bRect = new Rectangle(V1.X, V1.Y, (int)(((double)m_uiImage.Width) * m_zoom), (int)(((double)m_uiImage.Height) * m_zoom));
            }
            else if (!m_isOriginalSize)
            {
                fit();
            }
            Refresh();
        }

        private void render(Graphics g)
        {
            if (m_bitmap != null)
            {
                g.DrawImage(m_bitmap, new Rectangle(0, 0, Width, Height), 0, 0, Width, Height, GraphicsUnit.Pixel);
            }
        }

        /// <summary>
        /// With zero width or height no buffer exists, and OnPaint then draws nothing.
        /// </summary>
        private void createDoubleBuffer()
        {
            if (m_bitmap != null)
            {
                m_bitmap.Dispose();
                m_bitmap = null;
            }
            if (m_graphics != null)
            {
                m_graphics.Dispose();
                m_graphics = null;
            }
            if (Height == 0 || Width == 0)
            {
                return;
            }
            m_bitmap = new Bitmap(Width, Height);
            m_graphics = Graphics.FromImage(m_bitmap);
        }

        /// <summary>
        /// An image that already fits is shown at 1:1. Otherwise it is scaled to the width if the
        /// scaled height fits, else to the height, and then centred. Example: a 1600 by 800 image
        /// in an 800 by 600 box gives ratio 0.5, shown at 800 by 400 with Y at 100 and zoom 0.5.
        /// </summary>
        private void fit()
        {
            if (m_uiImage != null)
            {
                double xRatio = (double)Width / m_uiImage.Width;
                double yRatio = (double)Height / m_uiImage.Height;
                if (m_uiImage.Width <= Width && m_uiImage.Height <= Height)
                {
                    m_bRect.Width = m_uiImage.Width;
                    m_bRect.Height = m_uiImage.Height;
                }
                else if (xRatio * m_uiImage.Height < Height)
                {
                    m_bRect.Height = Convert.ToInt32(Math.Ceiling(xRatio * m_uiImage.Height));
                    m_bRect.Width = Width;
                }
                else
                {
                    m_bRect.Width = Convert.ToInt32(Math.Ceiling(yRatio * m_uiImage.Width));
                    m_bRect.Height = Height;
                }
                m_bRect.X = (Width - m_bRect.Width) / 2;
                m_bRect.Y = (Height - m_bRect.Height) / 2;
                m_zoom = (double)m_bRect.Width / m_uiImage.Width;
                m_isOriginalSize = true;
            }
            Refresh();
        }

        /// <summary>
        /// Returns the normalised rectangle in screen coordinates, the form zoomToArea expects.
        /// </summary>
        private Rectangle calculateRectangle(Point areaStart, Point areaEnd)
        {
            Rectangle rect = new Rectangle();
            areaStart = this.PointToScreen(areaStart);
            areaEnd = this.PointToScreen(areaEnd);
            rect.X = Math.Min(areaStart.X, areaEnd.X);
            rect.Width = Math.Abs(areaStart.X - areaEnd.X);
            rect.Y = Math.Min(areaStart.Y, areaEnd.Y);
            rect.Height = Math.Abs(areaStart.Y - areaEnd.Y);
            return rect;
        }

        /// <summary>
        /// Returns the new top-left for an image of the given size so that the image point under
        /// the cursor stays in place. Example: m_bRect at X 0 with width 100, new width 200, cursor
        /// at 30: the distance of 30 becomes 60, and X = -(60 - 30) = -30, so that point is still
        /// at 30.
        /// </summary>
        private Point pointToOrigin(Point cursorLocation, int width, int height)
        {
            //Calculate zoom ratio
            double xRatio = (double)width / m_bRect.Width;
            double yRatio = (double)height / m_bRect.Height;
            //Calculate relative position of mouse 
            int distanceX = invertValue(m_bRect.X) + cursorLocation.X;
            int distanceY = invertValue(m_bRect.Y) + cursorLocation.Y;
            //Calculate relative position of mouse to zoomed image
            int zoomedDistanceX = (int)(distanceX * xRatio);
            int zoomedDistanceY = (int)(distanceY * yRatio);
            //Calculate start points
            int xPoint = invertValue(zoomedDistanceX - cursorLocation.X);
            int yPoint = invertValue(zoomedDistanceY - cursorLocation.Y);
            return new Point(xPoint, yPoint);
        }

        /// <summary>
        /// Image offsets are negative when the image is moved left or up; negating one turns it
        /// into a distance into the image.
        /// </summary>
        private int invertValue(int value)
        {
            return (value * -1);
        }
    }
}
