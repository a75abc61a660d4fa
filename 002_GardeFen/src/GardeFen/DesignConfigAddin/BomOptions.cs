/*
 * Options for reading a bill of materials: which properties to collect, tree or other BOM mode,
 * optional part name and file filters, and whether to read part keys.
 */
using System.Collections.Generic;
using SolidEdge.Assembly.Interop;
namespace GardeFen.DesignConfigAddin {
    public class BomOptions {
        public List<string> PropertyNames = new List<string>();
        public E_BOM_Mode BomMode = E_BOM_Mode.BomTree;
        public string FilterByPartName;
        public string FilterByPartFile;
        public bool ReadPartKeys;

        public BomOptions() {
        }

        public int _CurrLevel = 0;

        /// <summary>
        /// Builds a new instance on every get, so a caller that changes the returned options does
        /// not affect later users of Default.
        /// </summary>
        public static BomOptions Default { get => new BomOptions(); }
    }
}
