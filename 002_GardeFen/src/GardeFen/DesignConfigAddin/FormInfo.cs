using System.Drawing;
using System.Windows.Forms;

namespace GardeFen.DesignConfigAddin {
  /// <summary>
  /// Saved window geometry and style. The nullable members stay null unless set, and null means the
  /// form's own default.
  /// </summary>
  public class FormInfo {
    public string name;
    public string caption;
    public Icon icon;
    public Point? location;
    public Size? size;
    public bool topmost;
    public bool modified;
    public FormStartPosition? startpos = null;
    public FormWindowState? winstate = null;
    public FormBorderStyle? border = null;

    public FormInfo(Size size, Point location) {
      // Both values must be non-empty or neither is kept. Point.IsEmpty is true at (0,0), so a
      // saved origin position drops the saved size too.
      if (!size.IsEmpty && !location.IsEmpty) {
        this.size = size;
        this.location = location;
        // Manual makes the form use the stored location rather than its default placement.
        startpos = FormStartPosition.Manual;
      }
    }

    /// <summary>
    /// If modified, current location is copied to the specified objects
    /// </summary>
    /// <param name="size">Source and destination</param>
    /// <param name="location">Source and destination</param>
    public void UpdateSizeAndLocation(ref Size size, ref Point location) {
      if (!modified) return;
      size = this.size.Value;
      location = this.location.Value;
    }
  }
}
