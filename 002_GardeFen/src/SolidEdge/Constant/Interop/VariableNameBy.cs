#pragma warning disable CS1591

namespace SolidEdge.Constant.Interop
{
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// Selects user names, system names or both for variable lookups.
    /// </summary>
    [TypeIdentifier("C467A6F5-27ED-11D2-BE30-080036B4D502", "SolidEdge.Constant.Interop.VariableNameBy")]
    public enum VariableNameBy
    {
        seVariableNameByUser = 0,
        
        seVariableNameBySystem = 1,
        
        seVariableNameByBoth = 2,
    }
}
