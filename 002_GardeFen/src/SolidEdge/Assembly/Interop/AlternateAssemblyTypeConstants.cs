/*
 * Enumerates two alternate-assembly kinds as integer constants, numbered from 1, not 0.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace SolidEdge.Assembly.Interop
{
   public enum AlternateAssemblyTypeConstants
   {
      seAlternateAssemblyType_Family = 1,
      seAlternateAssemblyType_AlternatePosition = 2,
   }
}
