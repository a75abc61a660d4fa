using System;
using System.Windows.Forms;
using ViewerControl3d.Models;
using Xunit;

public class ViewerControl3dTests
{
    [Fact]
    public void CameraPositionSetIsGotBack()
    {
        using (var control = new ViewerControl3d.ViewerControl3d(IntPtr.Zero))
        {
            var set = new CameraPosition
            {
                eyePosX = 1, eyePosY = 2, eyePosZ = 3, targetX = 4, targetY = 5, targetZ = 6,
                upX = 0, upY = 0, upZ = 1, frameX = 0.5, frameY = 0.25, clipX = 0.01, clipY = 9, framescale = 2
            };
            control.SetCameraPosition(set);
            var got = control.GetCameraPosition();
            Assert.Equal(new[] { 1.0, 2, 3, 4, 5, 6, 0, 0, 1, 0.5, 0.25, 0.01, 9, 2 },
                new[] { got.eyePosX, got.eyePosY, got.eyePosZ, got.targetX, got.targetY, got.targetZ, got.upX, got.upY, got.upZ,
                        got.frameX, got.frameY, got.clipX, got.clipY, got.framescale });
        }
    }

    [Fact]
    public void ZoomModeDragZoomsOnlyPastTheThresholdAndIgnoresTheWheel()
    {
        using (var control = new ViewerControl3d.ViewerControl3d(IntPtr.Zero))
        {
            control.SetMode(ViewControl3dModes.Zoom);
            double before = control.GetCameraPosition().framescale;
            control.Viewer3dUserControl_MouseDown(control, new MouseEventArgs(MouseButtons.Left, 1, 10, 100, 0));
            control.Viewer3dUserControl_MouseMove(control, new MouseEventArgs(MouseButtons.Left, 0, 10, 104, 0));
            control.Viewer3dUserControl_MouseWheel(control, new MouseEventArgs(MouseButtons.None, 0, 10, 104, 120));
            Assert.Equal(before, control.GetCameraPosition().framescale);
            control.Viewer3dUserControl_MouseMove(control, new MouseEventArgs(MouseButtons.Left, 0, 10, 106, 0));
            Assert.True(control.GetCameraPosition().framescale > before);
        }
    }
}
