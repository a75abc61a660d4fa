using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace SolidEdge.Assembly.Interop
{
   /// <summary>
   /// Values are fixed by the type library and must match it exactly.
   /// </summary>
   [TypeIdentifier("3E2B3BD4-F0B9-11D1-BDFD-080036B4D502", "SolidEdge.Assembly.Interop.AlternateAssemblyTypeConstants")]
   public enum AlternateAssemblyTypeConstants
   {
      seAlternateAssemblyType_Family = 1,
      seAlternateAssemblyType_AlternatePosition = 2,
   }
}
