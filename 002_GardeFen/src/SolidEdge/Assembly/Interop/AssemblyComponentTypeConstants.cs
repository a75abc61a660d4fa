using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace SolidEdge.Assembly.Interop
{
   /// <summary>
   /// Numeric values come from the type library; zero means every component type.
   /// </summary>
   [TypeIdentifier("3E2B3BD4-F0B9-11D1-BDFD-080036B4D502", "SolidEdge.Assembly.Interop.AssemblyComponentTypeConstants")]
   public enum AssemblyComponentTypeConstants
   {
      seAssemblyComponentTypeAll = 0,
      seAssemblyComponentTypeReference = 1,
      seAssemblyComponentTypeFramePart = 2,
      seAssemblyComponentTypeEndCapPart = 3,
      seAssemblyComponentTypePatterns = 4,
      seAssemblyComponentTypePipe = 5,
      seAssemblyComponentTypeBoltedConnection = 6,
   }
}
