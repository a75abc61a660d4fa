/*
 * Twenty length readout units are numbered 0 through 19 with no gaps. The server receives only the
 * integer value, so adding or reordering members would change what each number means.
 */
#pragma warning disable CS1591

namespace SolidEdge.Constant.Interop
{
    using System.Runtime.InteropServices;
    
    
    public enum UnitOfMeasureLengthReadoutConstants
    {
        seLengthInch = 0,
        
        seLengthFoot = 1,
        
        seLengthInchAbbr = 2,
        
        seLengthFootAbbr = 3,
        
        seLengthFootInch = 4,
        
        seLengthFootInchAbbr = 5,
        
        seLengthYard = 6,
        
        seLengthMile = 7,
        
        seLengthTenth = 8,
        
        seLengthHundredth = 9,
        
        seLengthThousandth = 10,
        
        seLengthRod = 11,
        
        seLengthPole = 12,
        
        seLengthChain = 13,
        
        seLengthFurlong = 14,
        
        /// <summary>
        /// Metric units run from 15 through 19, after every non-metric entry. A range check such as
        /// value &gt;= 15 separates the two groups only while this order holds.
        /// </summary>
        seLengthMeter = 15,
        
        seLengthCentimeter = 16,
        
        seLengthMillimeter = 17,
        
        seLengthKilometer = 18,
        
        seLengthNanometer = 19,
    }
}
