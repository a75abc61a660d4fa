using System.Runtime.InteropServices;

namespace SolidEdge.Part.Interop
{
  /// <summary>
  /// Type equivalence ties this enum to the COM library identifier, so member values must match the
  /// server exactly.
  /// </summary>
  [TypeIdentifier("8A7EFA42-F000-11D1-BDFC-080036B4D502", "SolidEdge.Part.Interop.WeldmentGlobalConstants")]
  public enum WeldmentGlobalConstants
  {
    /// <summary>
    /// Values are passed straight to GetGlobalParameter; numbering starts at one, so zero names no
    /// parameter.
    /// </summary>
    seWeldmentGlobalDensity = 1,
    seWeldmentGlobalAccuracyForDensity = 2,
    seWeldmentGlobalBeadsDensity = 3,
    seWeldmentGlobalMaterial = 4,
    seWeldmentGlobalBeadMaterial = 5,
    seWeldmentGlobalAutomaticUpdate = 6,
    seWeldmentGlobalUpdatePhysicalPropertiesOnSave = 7,
  }
}
