using System;
using System.Windows.Forms;

namespace GardeFen.DesignConfigAddin
{
  /// <summary>
  /// Containing help for detecting some modifier keys like Shift and more
  /// </summary>
  internal static class KeyboardUtil
  {
    /// <summary>
    /// Check if any shift key is pressed
    /// </summary>
    public static Boolean IsShiftPressed() => Control.ModifierKeys == Keys.Shift;

    /// <summary>
    /// Check if any Control keys is pressed
    /// </summary>
    public static Boolean IsCtrlPressed() => Control.ModifierKeys == Keys.Control;
    
    /// <summary>
    /// Check if any Alternative keys is pressed
    /// </summary>
    public static Boolean IsAltPressed() => Control.ModifierKeys == Keys.Alt;
  }
}
