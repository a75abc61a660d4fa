/*
 * Passes a table of rows of cells to import handlers, along with whether its first row is a
 * header; handlers may set Cancel.
 */
using System;
namespace GardeFen.DesignConfigAddin.Panels.Values 
{
    public class ImportValuesEventArgs : EventArgs 
    {
        public string[][] Table { get; }
        public bool HasHeader;
        public bool Cancel { get; set; } = false;
        public ImportValuesEventArgs(string[][] table, bool hasHeader)
        {
            Table = table;
            HasHeader = hasHeader;
        }
    }
}
