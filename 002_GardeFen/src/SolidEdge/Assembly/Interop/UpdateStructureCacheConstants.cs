/*
 * Two modes, 1 and 2, are passed to the server as plain integers, so their values must stay as
 * declared.
 */
#pragma warning disable CS1591

namespace SolidEdge.Assembly.Interop
{
    using System.Runtime.InteropServices;
    
    
    public enum UpdateStructureCacheConstants
    {
        seUseOpenDocuments = 1,
        
        seWalkFilesOnDisk = 2,
    }
}
