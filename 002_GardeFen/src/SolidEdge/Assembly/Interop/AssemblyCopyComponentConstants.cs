using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace SolidEdge.Assembly.Interop
{
   /// <summary>
   /// Values must match the type library; the Specified options pair with the component arguments
   /// of ChangeSource.
   /// </summary>
   [TypeIdentifier("3E2B3BD4-F0B9-11D1-BDFD-080036B4D502", "SolidEdge.Assembly.Interop.AssemblyCopyComponentConstants")]
   public enum AssemblyCopyComponentConstants
   {
      seAssemblyCopyComponentsIncludeAll = 0,
      seAssemblyCopyComponentsExcludeAll = 1,
      seAssemblyCopyComponentsIncludeSpecified = 2,
      seAssemblyCopyComponentsExcludeSpecified = 3,
   }
}
