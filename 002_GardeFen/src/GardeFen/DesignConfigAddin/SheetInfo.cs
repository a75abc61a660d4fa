/*
 * Plain data record for one drawing sheet: its name, size label, width and height, whether it is a
 * background sheet, and its views, which start as an empty list.
 */
using System.Collections.Generic;
using SolidEdge.Assembly.Interop;

namespace GardeFen.DesignConfigAddin {
    public class SheetInfo {
        public string Name { get; set; }

        public string Size { get; set; }

        public double Width { get; set; }

        public double Height { get; set; }

        public bool IsBackground { get; set; }

        public List<ViewInfo> Views { get; set; } = new List<ViewInfo>();
    }
}
