/*
 * Calls the 3D viewer control's mouse handlers directly, without a window, to check Zoom mode. A
 * 4-pixel left drag and a wheel notch leave the frame scale unchanged, and stretching the drag to
 * 6 pixels enlarges it.
 */
using System;
using System.Windows.Forms;
using ViewerControl3d.Models;
using Xunit;

public class ViewerControl3dTests
{
    [Fact]
    public void ZoomModeDragZoomsOnlyPastTheThresholdAndIgnoresTheWheel()
    {
        using (var control = new ViewerControl3d.ViewerControl3d(IntPtr.Zero))
        {
            control.SetMode(ViewControl3dModes.Zoom);
            double before = control.GetCameraPosition().framescale;
            control.Viewer3dUserControl_MouseDown(control, new MouseEventArgs(MouseButtons.Left, 1, 10, 100, 0));
            control.Viewer3dUserControl_MouseMove(control, new MouseEventArgs(MouseButtons.Left, 0, 10, 104, 0));
            // A wheel notch of 120 must not zoom in this mode.
            control.Viewer3dUserControl_MouseWheel(control, new MouseEventArgs(MouseButtons.None, 0, 10, 104, 120));
            Assert.Equal(before, control.GetCameraPosition().framescale);
            control.Viewer3dUserControl_MouseMove(control, new MouseEventArgs(MouseButtons.Left, 0, 10, 106, 0));
            Assert.True(control.GetCameraPosition().framescale > before);
        }
    }
}
