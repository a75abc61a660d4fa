namespace ViewerControl3d.Models
{
    /// <summary>
    /// What a mouse drag does in the viewer; Fit fits the view once and goes back to Default.
    /// </summary>
    public enum ViewControl3dModes
    {
        Default,
        Pan,
        Rotate,
        Zoom,
        Fit
    }
}
