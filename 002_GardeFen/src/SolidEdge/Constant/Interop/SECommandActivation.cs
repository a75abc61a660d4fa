/*
 * Each value is a distinct power of two, so several can be combined into one mask. For example,
 * Enabled | Checked gives 1 | 2 = 3, and ChangeUI | Enabled gives 1025.
 */
#pragma warning disable CS1591

namespace SolidEdge.Constant.Interop
{
    using System.Runtime.InteropServices;
    
    
    public enum SECommandActivation
    {
        seCmdActive_Enabled = 1,
        
        seCmdActive_Checked = 2,
        
        seCmdActive_ChangeText = 4,
        
        seCmdActive_UseDotMark = 8,
        
        seCmdActive_UseBitmap = 16,
        
        seCmdActive_Remove = 64,
        
        seCmdActive_ChangeTooltip = 512,
        
        seCmdActive_ChangeUI = 1024,
    }
}
