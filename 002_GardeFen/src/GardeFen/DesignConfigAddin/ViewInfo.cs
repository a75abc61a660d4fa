/*
 * Plain data record for one drawing view: its names, origin, size, bounds, scale, Solid Edge view
 * type, whether it is up to date, and the linked model file and configuration.
 */
using SolidEdge.Assembly.Interop;

namespace GardeFen.DesignConfigAddin {
    public class ViewInfo {
        public string Name { get; set; }

        /// <summary>
        /// Value of View.UIName (original comment value)
        /// </summary>
        public string UIName { get; set; }

        public double OrigX { get; set; }

        public double OrigY { get; set; }

        public double Width { get; set; }

        public double Height { get; set; }

        /// <summary>
        /// The four Min/Max bounds are separate properties. This class does not derive them from
        /// OrigX, OrigY, Width or Height, so whatever fills it must keep them consistent.
        /// </summary>
        public double Min_X { get; set; }

        public double Min_Y { get; set; }

        public double Max_X { get; set; }

        public double Max_Y { get; set; }

        public double Scale { get; set; }

        /// <summary>
        /// Solid Edge View.Type
        /// </summary>
        public string ViewType { get; set; }

        public bool IsUpToDate { get; set; }

        public string ModelLink { get; set; }

        public string ModelConfig { get; set; }
    }
}
