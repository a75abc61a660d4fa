namespace ViewerControl3d.Models
{
    /// <summary>
    /// The range of the shown objects. Fields, because they are passed by ref to the viewer.
    /// </summary>
    public class BoundingBox
    {
        public double MinX;
        public double MinY;
        public double MinZ;
        public double MaxX;
        public double MaxY;
        public double MaxZ;
    }
}
