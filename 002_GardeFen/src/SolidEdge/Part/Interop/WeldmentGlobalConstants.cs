/*
 * Integer codes, from 1 to 7, that choose which global weldment parameter GetGlobalParameter
 * reads.
 */
using System.Runtime.InteropServices;

namespace SolidEdge.Part.Interop
{
  public enum WeldmentGlobalConstants
  {
    seWeldmentGlobalDensity = 1,
    seWeldmentGlobalAccuracyForDensity = 2,
    seWeldmentGlobalBeadsDensity = 3,
    seWeldmentGlobalMaterial = 4,
    seWeldmentGlobalBeadMaterial = 5,
    seWeldmentGlobalAutomaticUpdate = 6,
    seWeldmentGlobalUpdatePhysicalPropertiesOnSave = 7,
  }
}
