/*
 * Enumerates four include-or-exclude choices, for all components or only specified ones, which
 * AssemblyCopy.ChangeSource takes as its selection argument.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace SolidEdge.Assembly.Interop
{
   public enum AssemblyCopyComponentConstants
   {
      seAssemblyCopyComponentsIncludeAll = 0,
      seAssemblyCopyComponentsExcludeAll = 1,
      seAssemblyCopyComponentsIncludeSpecified = 2,
      seAssemblyCopyComponentsExcludeSpecified = 3,
   }
}
