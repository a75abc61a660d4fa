// Stand-in: declarations of the CAD host's part-document automation types (SolidEdge.Part.Interop)
// that the parts call and 031_SolidEdgeFrameworkInterop does not declare; implemented
// by stubs/SolidEdgeHost. Partial, so that other files can add members.
#pragma warning disable CS1591
namespace SolidEdge.Part.Interop
{
    using System.Collections;
    using SolidEdge.Framework.Interop;

    public partial interface PartDocument : SolidEdgeDocument
    {
        RefPlanes RefPlanes { get; }
        SimplifiedModels SimplifiedModels { get; }
        ProfileSets ProfileSets { get; }
    }

    public partial interface ProfileSets : IEnumerable
    {
        int Count { get; }
        ProfileSet Item(object Index);
        [System.Runtime.CompilerServices.IndexerName("Default")] ProfileSet this[object Index] { get; }
    }

    public partial interface ProfileSet
    {
        Profiles Profiles { get; }
    }

    public partial interface Profiles : IEnumerable
    {
        int Count { get; }
        Profile Item(object Index);
        [System.Runtime.CompilerServices.IndexerName("Default")] Profile this[object Index] { get; }
    }

    public partial interface Profile
    {
        bool Visible { get; set; }
    }

    public partial interface SheetMetalDocument : SolidEdgeDocument
    {
        RefPlanes RefPlanes { get; }
    }

    /// <summary>One body of a part with its features, each kind in its own list.</summary>
    public partial interface Model
    {
        string Name { get; }
        Features Features { get; }
        ExtrudedProtrusions ExtrudedProtrusions { get; }
        ExtrudedCutouts ExtrudedCutouts { get; }
        RevolvedProtrusions RevolvedProtrusions { get; }
        RevolvedCutouts RevolvedCutouts { get; }
        SweptCutouts SweptCutouts { get; }
        HelixCutouts HelixCutouts { get; }
        Patterns Patterns { get; }
        void RollToFeature(object pFeature);
    }

    public partial interface SimplifiedModels : IEnumerable
    {
        int Count { get; }
        SimplifiedModel Item(object Index);
        [System.Runtime.CompilerServices.IndexerName("Default")] SimplifiedModel this[object Index] { get; }
    }

    public partial interface SimplifiedModel : Model
    {
    }

    public partial interface Features
    {
        int Count { get; }
    }

    /// <summary>What every feature has: its edge-bar name, its system name and its suppressed state.</summary>
    public partial interface ExtrudedProtrusion { string Name { get; set; } string EdgebarName { get; } string SystemName { get; } bool Suppress { get; set; } int Type { get; } void Delete(); }
    public partial interface ExtrudedCutout { string Name { get; set; } string EdgebarName { get; } string SystemName { get; } bool Suppress { get; set; } int Type { get; } void Delete(); }
    public partial interface RevolvedProtrusion { string Name { get; set; } string EdgebarName { get; } string SystemName { get; } bool Suppress { get; set; } int Type { get; } void Delete(); }
    public partial interface RevolvedCutout { string Name { get; set; } string EdgebarName { get; } string SystemName { get; } bool Suppress { get; set; } int Type { get; } void Delete(); }
    public partial interface SweptCutout { string Name { get; set; } string EdgebarName { get; } string SystemName { get; } bool Suppress { get; set; } int Type { get; } void Delete(); }
    public partial interface HelixCutout { string Name { get; set; } string EdgebarName { get; } string SystemName { get; } bool Suppress { get; set; } int Type { get; } void Delete(); }
    public partial interface Pattern { string Name { get; set; } string EdgebarName { get; } string SystemName { get; } bool Suppress { get; set; } int Type { get; } void Delete(); }

    public partial interface ExtrudedProtrusions : IEnumerable { int Count { get; } ExtrudedProtrusion Item(object Index); [System.Runtime.CompilerServices.IndexerName("Default")] ExtrudedProtrusion this[object Index] { get; } }
    public partial interface ExtrudedCutouts : IEnumerable { int Count { get; } ExtrudedCutout Item(object Index); [System.Runtime.CompilerServices.IndexerName("Default")] ExtrudedCutout this[object Index] { get; } }
    public partial interface RevolvedProtrusions : IEnumerable { int Count { get; } RevolvedProtrusion Item(object Index); [System.Runtime.CompilerServices.IndexerName("Default")] RevolvedProtrusion this[object Index] { get; } }
    public partial interface RevolvedCutouts : IEnumerable { int Count { get; } RevolvedCutout Item(object Index); [System.Runtime.CompilerServices.IndexerName("Default")] RevolvedCutout this[object Index] { get; } }
    public partial interface SweptCutouts : IEnumerable { int Count { get; } SweptCutout Item(object Index); [System.Runtime.CompilerServices.IndexerName("Default")] SweptCutout this[object Index] { get; } }
    public partial interface HelixCutouts : IEnumerable { int Count { get; } HelixCutout Item(object Index); [System.Runtime.CompilerServices.IndexerName("Default")] HelixCutout this[object Index] { get; } }
    public partial interface Patterns : IEnumerable { int Count { get; } Pattern Item(object Index); [System.Runtime.CompilerServices.IndexerName("Default")] Pattern this[object Index] { get; } }

    public partial interface RefPlanes : IEnumerable
    {
        int Count { get; }
        RefPlane Item(object Index);
        [System.Runtime.CompilerServices.IndexerName("Default")] RefPlane this[object Index] { get; }
        bool Visible { get; set; }
    }

    public partial interface RefPlane
    {
        string Name { get; set; }
        bool Visible { get; set; }
    }

    public partial interface AdjustableDefinition
    {
    }

    public partial interface WeldmentModel
    {
    }
}
