// Stand-in for the native 3D renderer that ViewerControl3d wraps (a C++/CLI assembly over a native
// renderer in the original, which can't be had here). It is not a renderer: it keeps the camera,
// the range and the settings the control gives it and draws a plain picture of the loaded part,
// its range as a box seen from the camera (with the axes when asked), into the control's window and
// into the images SaveImage writes. The host stand-in holds no geometry, so a loaded part is shown
// as the range (a 1 x 1 x 1 box until SetRange gives another).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace ViewerControl3dCli
{
    public class CViewerControl3dCli
    {
        struct Vec
        {
            public double X, Y, Z;
            public Vec(double x, double y, double z) { X = x; Y = y; Z = z; }
            public static Vec operator +(Vec a, Vec b) => new Vec(a.X + b.X, a.Y + b.Y, a.Z + b.Z);
            public static Vec operator -(Vec a, Vec b) => new Vec(a.X - b.X, a.Y - b.Y, a.Z - b.Z);
            public static Vec operator *(Vec a, double s) => new Vec(a.X * s, a.Y * s, a.Z * s);
            public double Dot(Vec b) => X * b.X + Y * b.Y + Z * b.Z;
            public Vec Cross(Vec b) => new Vec(Y * b.Z - Z * b.Y, Z * b.X - X * b.Z, X * b.Y - Y * b.X);
            public double Length => Math.Sqrt(Dot(this));
            public Vec Unit() { double l = Length; return l == 0 ? this : this * (1 / l); }
        }

        Control m_window;
        int m_width = 1, m_height = 1;
        Color m_background = Color.White;
        string m_fileName;

        // camera
        Vec m_eye = new Vec(1, 1, 1), m_target, m_up = new Vec(0, 0, 1);
        double m_frameX = 2, m_frameY = 2, m_clipX = 0.01, m_clipY = 100, m_frameScale = 1;
        // range
        Vec m_min = new Vec(0, 0, 0), m_max = new Vec(1, 1, 1);
        // last mouse position of a drag
        Point m_last;
        bool m_dragging;

        public bool IsCentered { get; set; }

        public bool ShowAxes { get; set; }

        public void Initialize(IntPtr hwnd)
        {
            m_window = Control.FromHandle(hwnd);
            if (m_window != null)
            {
                m_width = Math.Max(1, m_window.Width);
                m_height = Math.Max(1, m_window.Height);
            }
        }

        public void Resize(int width, int height)
        {
            m_width = Math.Max(1, width);
            m_height = Math.Max(1, height);
            Render();
        }

        /// <summary>
        /// Loads the part fileId of the host whose GCHandle app is: it must be one of the host's
        /// open documents (by full name or name). The excluded faces are not drawn by this stand-in.
        /// </summary>
        public void LoadData(IntPtr app, string fileId, int csIndex, Dictionary<string, int[]> exceptFaceIDs)
        {
            if (app == IntPtr.Zero)
            {
                throw new ArgumentNullException(nameof(app));
            }
            object host = GCHandle.FromIntPtr(app).Target;
            object documents = host.GetType().GetProperty("Documents")?.GetValue(host);
            foreach (object document in (documents as IEnumerable) ?? new object[0])
            {
                foreach (string property in new[] { "FullName", "Name" })
                {
                    object name = document.GetType().GetProperty(property)?.GetValue(document);
                    if (string.Equals(name as string, fileId, StringComparison.OrdinalIgnoreCase))
                    {
                        m_fileName = Path.GetFileName(fileId);
                        return;
                    }
                }
            }
            throw new ArgumentException("The document " + fileId + " is not open in the host", nameof(fileId));
        }

        /// <summary>Looks at the range from the current direction, so that the whole range fits.</summary>
        public void ResetCameraZoom()
        {
            Vec center = IsCentered ? (m_min + m_max) * 0.5 : new Vec(0, 0, 0);
            double size = Math.Max((m_max - m_min).Length, 1e-6);
            Vec direction = (m_eye - m_target).Unit();
            if (direction.Length == 0)
            {
                direction = new Vec(1, 1, 1).Unit();
            }
            m_target = center;
            m_eye = center + direction * (2 * size);
            m_frameX = m_frameY = 1.2 * size;
            m_frameScale = 1;
            m_clipX = 0.01 * size;
            m_clipY = 4 * size;
            Render();
        }

        public void Zoom(int delta)
        {
            double factor = Math.Pow(1.1, delta / 120.0);
            m_frameScale *= factor;
            Render();
        }

        public void OnMouseDown(int x, int y)
        {
            m_last = new Point(x, y);
            m_dragging = true;
        }

        public void OnMouseUp(int x, int y)
        {
            m_dragging = false;
        }

        public void OnMouseMove(int x, int y)
        {
            if (!m_dragging)
            {
                m_last = new Point(x, y);
            }
        }

        /// <summary>Turns the camera about the target: across the window about the up axis, up and down about the side axis.</summary>
        public void Rotate(int x, int y)
        {
            double dx = (x - m_last.X) * Math.PI / 360, dy = (y - m_last.Y) * Math.PI / 360;
            m_last = new Point(x, y);
            Vec forward = (m_target - m_eye), side = forward.Cross(m_up).Unit();
            Vec offset = RotateAbout(m_eye - m_target, m_up.Unit(), -dx);
            offset = RotateAbout(offset, side, -dy);
            m_up = RotateAbout(m_up, side, -dy).Unit();
            m_eye = m_target + offset;
            Render();
        }

        public void Pan(int x, int y)
        {
            double perPixel = UnitsPerPixel(m_width, m_height);
            Vec forward = (m_target - m_eye).Unit(), side = forward.Cross(m_up).Unit(), up = side.Cross(forward);
            Vec move = side * (-(x - m_last.X) * perPixel) + up * ((y - m_last.Y) * perPixel);
            m_last = new Point(x, y);
            m_eye = m_eye + move;
            m_target = m_target + move;
            Render();
        }

        public void GetCameraPosition(ref double eyePosX, ref double eyePosY, ref double eyePosZ,
            ref double targetX, ref double targetY, ref double targetZ, ref double upX, ref double upY, ref double upZ,
            ref double frameX, ref double frameY, ref double clipX, ref double clipY, ref double framescale)
        {
            eyePosX = m_eye.X; eyePosY = m_eye.Y; eyePosZ = m_eye.Z;
            targetX = m_target.X; targetY = m_target.Y; targetZ = m_target.Z;
            upX = m_up.X; upY = m_up.Y; upZ = m_up.Z;
            frameX = m_frameX; frameY = m_frameY; clipX = m_clipX; clipY = m_clipY; framescale = m_frameScale;
        }

        public void SetCameraPosition(double eyePosX, double eyePosY, double eyePosZ,
            double targetX, double targetY, double targetZ, double upX, double upY, double upZ,
            double frameX, double frameY, double clipX, double clipY, double framescale)
        {
            m_eye = new Vec(eyePosX, eyePosY, eyePosZ);
            m_target = new Vec(targetX, targetY, targetZ);
            m_up = new Vec(upX, upY, upZ);
            m_frameX = frameX; m_frameY = frameY; m_clipX = clipX; m_clipY = clipY; m_frameScale = framescale;
        }

        public void GetRange(ref double minX, ref double minY, ref double minZ, ref double maxX, ref double maxY, ref double maxZ)
        {
            minX = m_min.X; minY = m_min.Y; minZ = m_min.Z;
            maxX = m_max.X; maxY = m_max.Y; maxZ = m_max.Z;
        }

        public void SetRange(double minX, double minY, double minZ, double maxX, double maxY, double maxZ)
        {
            m_min = new Vec(Math.Min(minX, maxX), Math.Min(minY, maxY), Math.Min(minZ, maxZ));
            m_max = new Vec(Math.Max(minX, maxX), Math.Max(minY, maxY), Math.Max(minZ, maxZ));
        }

        public void SetBackgroundColor(float r, float g, float b)
        {
            m_background = Color.FromArgb(Clamp(r), Clamp(g), Clamp(b));
        }

        public void Render()
        {
            if (m_window == null || !m_window.IsHandleCreated || !m_window.Visible)
            {
                return;
            }
            using (Bitmap picture = Draw(m_width, m_height, m_eye, m_up, m_frameScale, "shaded"))
            using (Graphics g = m_window.CreateGraphics())
            {
                g.DrawImageUnscaled(picture, 0, 0);
            }
        }

        /// <summary>
        /// Writes the picture in the window's size, seen with the camera turned by rx, ry, rz degrees
        /// about the x, y and z axes through the target and zoomed by zoom (1 keeps it); the kept
        /// camera does not change. mode "wireframe" draws edges only. The file type follows the extension.
        /// </summary>
        public void SaveImage(string fileName, string mode, float rx, float ry, float rz, float zoom)
        {
            Vec offset = m_eye - m_target, up = m_up;
            foreach (var turn in new[] { (new Vec(1, 0, 0), rx), (new Vec(0, 1, 0), ry), (new Vec(0, 0, 1), rz) })
            {
                double angle = turn.Item2 * Math.PI / 180;
                offset = RotateAbout(offset, turn.Item1, angle);
                up = RotateAbout(up, turn.Item1, angle);
            }
            double scale = m_frameScale * (zoom > 0 ? zoom : 1);
            using (Bitmap picture = Draw(m_width, m_height, m_target + offset, up, scale, mode))
            {
                picture.Save(fileName, FormatOf(fileName));
            }
        }

        static ImageFormat FormatOf(string fileName)
        {
            switch (Path.GetExtension(fileName).ToLowerInvariant())
            {
                case ".jpg":
                case ".jpeg": return ImageFormat.Jpeg;
                case ".bmp": return ImageFormat.Bmp;
                case ".gif": return ImageFormat.Gif;
                default: return ImageFormat.Png;
            }
        }

        static int Clamp(float channel)
        {
            return Math.Max(0, Math.Min(255, (int)Math.Round(channel * 255)));
        }

        static Vec RotateAbout(Vec v, Vec axis, double angle)
        {
            // Rodrigues' rotation formula
            axis = axis.Unit();
            double c = Math.Cos(angle), s = Math.Sin(angle);
            return v * c + axis.Cross(v) * s + axis * (axis.Dot(v) * (1 - c));
        }

        double UnitsPerPixel(int width, int height)
        {
            return Math.Max(m_frameX / width, m_frameY / height) / m_frameScale;
        }

        Bitmap Draw(int width, int height, Vec eye, Vec up, double frameScale, string mode)
        {
            Vec forward = (m_target - eye).Unit(), side = forward.Cross(up).Unit(), upward = side.Cross(forward);
            double perPixel = Math.Max(m_frameX / width, m_frameY / height) / frameScale;
            Func<Vec, PointF> project = p =>
            {
                Vec d = p - m_target;
                return new PointF((float)(width / 2.0 + d.Dot(side) / perPixel), (float)(height / 2.0 - d.Dot(upward) / perPixel));
            };
            Func<Vec, double> depth = p => (p - eye).Dot(forward);

            Bitmap picture = new Bitmap(width, height);
            using (Graphics g = Graphics.FromImage(picture))
            {
                g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias;
                g.Clear(m_background);
                Vec[] corners = new Vec[8];
                for (int i = 0; i < 8; i++)
                {
                    corners[i] = new Vec((i & 1) == 0 ? m_min.X : m_max.X, (i & 2) == 0 ? m_min.Y : m_max.Y, (i & 4) == 0 ? m_min.Z : m_max.Z);
                }
                int[][] faces = { new[] { 0, 1, 3, 2 }, new[] { 4, 5, 7, 6 }, new[] { 0, 1, 5, 4 }, new[] { 2, 3, 7, 6 }, new[] { 0, 2, 6, 4 }, new[] { 1, 3, 7, 5 } };
                Vec[] normals = { new Vec(0, 0, -1), new Vec(0, 0, 1), new Vec(0, -1, 0), new Vec(0, 1, 0), new Vec(-1, 0, 0), new Vec(1, 0, 0) };
                var order = Enumerable.Range(0, 6).OrderByDescending(f => faces[f].Average(c => depth(corners[c])));
                using (Pen edge = new Pen(Color.FromArgb(40, 40, 40), 1.5f))
                {
                    foreach (int f in order)
                    {
                        PointF[] outline = faces[f].Select(c => project(corners[c])).ToArray();
                        if (mode != "wireframe" && normals[f].Dot(forward) < 0)
                        {
                            int shade = (int)(90 + 140 * -normals[f].Dot(forward));
                            using (Brush fill = new SolidBrush(Color.FromArgb(shade / 2, shade * 3 / 4, Math.Min(255, shade))))
                            {
                                g.FillPolygon(fill, outline);
                            }
                        }
                        g.DrawPolygon(edge, outline);
                    }
                }
                if (ShowAxes)
                {
                    double length = Math.Max((m_max - m_min).Length / 2, 1e-6);
                    PointF origin = project(new Vec(0, 0, 0));
                    g.DrawLine(Pens.Red, origin, project(new Vec(length, 0, 0)));
                    g.DrawLine(Pens.Green, origin, project(new Vec(0, length, 0)));
                    g.DrawLine(Pens.Blue, origin, project(new Vec(0, 0, length)));
                }
                if (m_fileName != null)
                {
                    g.DrawString(m_fileName, SystemFonts.DefaultFont, Brushes.Black, 4, 4);
                }
            }
            return picture;
        }
    }
}
