/*
 * Three naming choices, 0 to 2. Value 2 stands for the case that covers both of the other two.
 */
#pragma warning disable CS1591

namespace SolidEdge.Constant.Interop
{
    using System.Runtime.InteropServices;
    
    
    public enum VariableNameBy
    {
        seVariableNameByUser = 0,
        
        seVariableNameBySystem = 1,
        
        seVariableNameByBoth = 2,
    }
}
