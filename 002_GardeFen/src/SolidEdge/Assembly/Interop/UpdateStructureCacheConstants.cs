#pragma warning disable CS1591

namespace SolidEdge.Assembly.Interop
{
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// Tells whether the structure cache is rebuilt from documents already open or by reading files
    /// from disk.
    /// </summary>
    [TypeIdentifier("3E2B3BD4-F0B9-11D1-BDFD-080036B4D502", "SolidEdge.Assembly.Interop.UpdateStructureCacheConstants")]
    public enum UpdateStructureCacheConstants
    {
        seUseOpenDocuments = 1,
        
        seWalkFilesOnDisk = 2,
    }
}
