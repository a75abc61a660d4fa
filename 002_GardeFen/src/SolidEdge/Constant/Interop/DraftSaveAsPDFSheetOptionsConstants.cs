#pragma warning disable CS1591

namespace SolidEdge.Constant.Interop
{
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// Chooses which drawing sheets a PDF export writes; 0 is the default value of the enum.
    /// </summary>
    [TypeIdentifier("C467A6F5-27ED-11D2-BE30-080036B4D502", "SolidEdge.Constant.Interop.DraftSaveAsPDFSheetOptionsConstants")]
    public enum DraftSaveAsPDFSheetOptionsConstants
    {
        seDraftSaveAsPDFSheetOptionsConstantsActiveSheet = 0,
        
        seDraftSaveAsPDFSheetOptionsConstantsAllSheets = 1,
        
        seDraftSaveAsPDFSheetOptionsConstantsSelectedSheets = 2,
    }
}
