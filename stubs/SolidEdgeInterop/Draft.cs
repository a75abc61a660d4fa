// Stand-in: declarations of the CAD host's draft (drawing) automation types (SolidEdge.Draft.Interop)
// that the parts call and 031_SolidEdgeFrameworkInterop does not declare; implemented
// by stubs/SolidEdgeHost. Partial, so that other files can add members.
#pragma warning disable CS1591
namespace SolidEdge.Draft.Interop
{
    using System.Collections;
    using SolidEdge.Framework.Interop;

    public enum SheetFitConstants { igFitAll = 0, igFitSheet = 1 }

    public partial interface DraftDocument : SolidEdgeDocument
    {
        SheetGroups SheetGroups { get; }
        Sheets Sheets { get; }
        string LastSavedVersion { get; }
    }

    public partial interface SheetGroups : System.Collections.Generic.IEnumerable<SheetGroup>
    {
        int Count { get; }
        SheetGroup Item(object Index);
        [System.Runtime.CompilerServices.IndexerName("Default")] SheetGroup this[object Index] { get; }
    }

    public partial interface SheetGroup
    {
        string Name { get; }
        Sheets Sheets { get; }
    }

    public partial interface Sheets : System.Collections.Generic.IEnumerable<Sheet>
    {
        int Count { get; }
        Sheet Item(object Index);
        [System.Runtime.CompilerServices.IndexerName("Default")] Sheet this[object Index] { get; }
        Sheet AddSheet(object Name = null, object SheetSectionType = null, object Template = null);
    }

    /// <summary>One drawing sheet: its size (metres) and its content (lines and texts, kept by the host).</summary>
    public partial interface Sheet
    {
        string Name { get; set; }
        SheetSetup SheetSetup { get; }
        void Activate();
    }

    public partial interface SheetSetup
    {
        double SheetWidth { get; set; }
        double SheetHeight { get; set; }
    }

    public partial interface SheetWindow : Window
    {
        Sheet ActiveSheet { get; set; }
        BackDrop Backdrop { get; }
        void FitEx(SheetFitConstants Fit);
        void SaveAsImage(string FileName, object Width = null, object Height = null, object Resolution = null, object ColorDepth = null, object ImageQuality = null, object Invert = null);
    }

    public partial interface BackDrop
    {
        int CustomSheetColor { get; set; }
    }

    public partial interface Sections : IEnumerable
    {
        int Count { get; }
    }

    public partial interface SectionSheets : IEnumerable
    {
        int Count { get; }
    }

    public partial interface Tables : IEnumerable
    {
        int Count { get; }
    }
}
