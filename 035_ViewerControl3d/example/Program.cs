// README example of 035: a form holding the viewer control; it loads a part of the host stand-in,
// gives it a range, fits it, turns it with a mouse drag as a user would, saves an image and closes
// (with --stay it stays open for more dragging).
using System;
using System.Drawing;
using System.Globalization;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using ViewerControl3d.Models;
using SEF = SolidEdge.Framework.Interop;

static class Program
{
    [STAThread]
    static int Main(string[] args)
    {
        string image = args.Length > 0 && !args[0].StartsWith("--") ? args[0] : "part.png";
        bool stay = Array.IndexOf(args, "--stay") >= 0;

        var app = new SolidEdgeHost.Application();
        var part = (SEF.SolidEdgeDocument)app.Documents.Add("SolidEdge.PartDocument");
        GCHandle host = GCHandle.Alloc(app);

        var form = new Form { Text = "Viewer: " + part.Name, ClientSize = new Size(640, 480) };
        var viewer = new ViewerControl3d.ViewerControl3d(GCHandle.ToIntPtr(host)) { Dock = DockStyle.Fill };
        form.Controls.Add(viewer);
        viewer.VisualDataLoaded += (s, e) => Console.WriteLine("loaded {0}", viewer.FileId);

        form.Shown += (s, e) =>
        {
            viewer.SetBackgroundColor(Color.WhiteSmoke);
            viewer.ShowAxes = true;
            viewer.LoadData(part.Name);
            // a plate of 100 x 60 x 20 mm (metres, as the host keeps them)
            viewer.BoundingBox = new BoundingBox { MinX = 0, MinY = 0, MinZ = 0, MaxX = 0.1, MaxY = 0.06, MaxZ = 0.02 };
            viewer.SetMode(ViewControl3dModes.Fit);
            Print("fitted ", viewer.GetCameraPosition());

            // drag with the left button 80 px to the right and 30 px up: turns the part
            viewer.Viewer3dUserControl_MouseDown(viewer, new MouseEventArgs(MouseButtons.Left, 1, 300, 240, 0));
            for (int i = 1; i <= 10; i++)
            {
                viewer.Viewer3dUserControl_MouseMove(viewer, new MouseEventArgs(MouseButtons.Left, 0, 300 + 8 * i, 240 - 3 * i, 0));
            }
            viewer.Viewer3dUserControl_MouseUp(viewer, new MouseEventArgs(MouseButtons.Left, 1, 380, 210, 0));
            Print("rotated", viewer.GetCameraPosition());

            viewer.SaveImage(image, "shaded", 0, 0, 0, 1);
            Console.WriteLine("saved {0}", System.IO.Path.GetFullPath(image));
            if (!stay)
            {
                form.Close();
            }
        };
        Application.Run(form);
        host.Free();
        app.Quit();
        return 0;
    }

    static void Print(string what, CameraPosition c)
    {
        Console.WriteLine(string.Format(CultureInfo.InvariantCulture,
            "{0} eye ({1:0.###}, {2:0.###}, {3:0.###}) target ({4:0.###}, {5:0.###}, {6:0.###}) up ({7:0.###}, {8:0.###}, {9:0.###})",
            what, c.eyePosX, c.eyePosY, c.eyePosZ, c.targetX, c.targetY, c.targetZ, c.upX, c.upY, c.upZ));
    }
}
