namespace ViewerControl3d.Models
{
    /// <summary>
    /// The viewer's camera: eye point, target point and up direction, the visible frame, the clip
    /// distances and the zoom scale. Fields, because they are passed by ref to the viewer.
    /// </summary>
    public class CameraPosition
    {
        public double eyePosX;
        public double eyePosY;
        public double eyePosZ;
        public double targetX;
        public double targetY;
        public double targetZ;
        public double upX;
        public double upY;
        public double upZ;
        public double frameX;
        public double frameY;
        public double clipX;
        public double clipY;
        public double framescale;
    }
}
