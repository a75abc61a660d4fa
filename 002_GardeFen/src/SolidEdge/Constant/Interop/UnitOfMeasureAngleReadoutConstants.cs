/*
 * Ten angle readout formats are numbered 0 through 9 with no gaps. The server receives only the
 * number, so existing values must keep their positions.
 */
#pragma warning disable CS1591

namespace SolidEdge.Constant.Interop
{
    using System.Runtime.InteropServices;
    
    
    public enum UnitOfMeasureAngleReadoutConstants
    {
        seAngleRadian = 0,
        
        seAngleDegree = 1,
        
        seAngleMinute = 2,
        
        seAngleSecond = 3,
        
        seAngleGradient = 4,
        
        /// <summary>
        /// Value 5 is the last full-name format. The abbreviated forms follow from 6 to 9.
        /// </summary>
        seAngleDegreeMinuteSecond = 5,
        
        seAngleDegreeAbbr = 6,
        
        seAngleMinuteAbbr = 7,
        
        seAngleSecondAbbr = 8,
        
        seAngleDegreeMinuteSecondAbbr = 9,
    }
}
