/*
 * Most members are single bits (1, 2, 4, 8, 16, 32). SeVariableVarTypeBoth is 3, the OR of
 * Dimension (1) and Variable (2), so testing a mask against it checks for both bits together.
 */
#pragma warning disable CS1591

namespace SolidEdge.Constant.Interop
{
    using System.Runtime.InteropServices;
    
    
    public enum VariableVarType
    {
        SeVariableVarTypeDimension = 1,
        
        SeVariableVarTypeVariable = 2,
        
        SeVariableVarTypeBoth = 3,
        
        SeVariableVarTypePMIDimension = 4,
        
        SeVariableVarSimulationVariable = 8,
        
        SeVariableVarPhysicalProperties = 16,
        
        SeVariableVarMaterialProperties = 32,
    }
}
