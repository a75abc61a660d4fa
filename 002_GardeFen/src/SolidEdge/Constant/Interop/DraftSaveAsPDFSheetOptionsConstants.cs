/*
 * Values 0 to 2 choose which sheets a PDF save covers. Only the number crosses the COM boundary,
 * so members must not be renumbered.
 */
#pragma warning disable CS1591

namespace SolidEdge.Constant.Interop
{
    using System.Runtime.InteropServices;
    
    
    public enum DraftSaveAsPDFSheetOptionsConstants
    {
        seDraftSaveAsPDFSheetOptionsConstantsActiveSheet = 0,
        
        seDraftSaveAsPDFSheetOptionsConstantsAllSheets = 1,
        
        seDraftSaveAsPDFSheetOptionsConstantsSelectedSheets = 2,
    }
}
