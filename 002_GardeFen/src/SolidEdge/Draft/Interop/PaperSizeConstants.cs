/*
 * Enumerates sheet paper sizes as the integer codes the drafting COM API exchanges.
 */
namespace SolidEdge.Draft.Interop
{
    using System.Runtime.InteropServices;

    /// <summary>
    /// Apart from the two negative values, sizes come in consecutive pairs: the even code is the
    /// tall orientation and the next odd code is the wide one. For example, igIsoA4Tall is 28 and
    /// igIsoA4Wide is 29, so code ^ 1 flips orientation within a pair.
    /// </summary>
    public enum PaperSizeConstants
    {
        /// <summary>
        /// The two negative codes are not part of any tall/wide pair, so orientation arithmetic
        /// such as code ^ 1 must skip them.
        /// </summary>
        igCustomSheetSize = -2,
        igSameAsPrintSetup = -1,
        igEngFolioTall = 0,
        igEngFolioWide = 1,
        igEngLegalTall = 2,
        igEngLegalWide = 3,
        igEngExecutiveTall = 4,
        igEngExecutiveWide = 5,
        igEngStatementTall = 6,
        igEngStatementWide = 7,
        igEngCom10Tall = 8,
        igEngCom10Wide = 9,
        igEngMonarchTall = 10,
        igEngMonarchWide = 11,
        igAnsiATall = 12,
        igAnsiAWide = 13,
        igAnsiBTall = 14,
        igAnsiBWide = 15,
        igAnsiCTall = 16,
        igAnsiCWide = 17,
        igAnsiDTall = 18,
        igAnsiDWide = 19,
        igAnsiETall = 20,
        igAnsiEWide = 21,
        igAnsiArchDTall = 22,
        igAnsiArchDWide = 23,
        igAnsiArchETall = 24,
        igAnsiArchEWide = 25,
        igIsoA5Tall = 26,
        igIsoA5Wide = 27,
        igIsoA4Tall = 28,
        igIsoA4Wide = 29,
        igIsoA3Tall = 30,
        igIsoA3Wide = 31,
        igIsoA2Tall = 32,
        igIsoA2Wide = 33,
        igIsoA1Tall = 34,
        igIsoA1Wide = 35,
        igIsoA0Tall = 36,
        igIsoA0Wide = 37,
        igIsoB5Tall = 38,
        igIsoB5Wide = 39,
        igIsoB4Tall = 40,
        igIsoB4Wide = 41,
        igIsoC5Tall = 42,
        igIsoC5Wide = 43,
        igIsoDLTall = 44,
        igIsoDLWide = 45,
        igIsoQuatroTall = 46,
        igIsoQuatroWide = 47
    }
}
