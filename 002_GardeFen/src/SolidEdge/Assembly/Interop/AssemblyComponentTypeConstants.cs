/*
 * Enumerates component categories as integer codes from 0 to 6.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace SolidEdge.Assembly.Interop
{
   public enum AssemblyComponentTypeConstants
   {
      /// <summary>
      /// Zero is the one value that names no single category; the categories run from 1 to 6
      /// without gaps.
      /// </summary>
      seAssemblyComponentTypeAll = 0,
      seAssemblyComponentTypeReference = 1,
      seAssemblyComponentTypeFramePart = 2,
      seAssemblyComponentTypeEndCapPart = 3,
      seAssemblyComponentTypePatterns = 4,
      seAssemblyComponentTypePipe = 5,
      seAssemblyComponentTypeBoltedConnection = 6,
   }
}
