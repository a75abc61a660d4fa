// Stand-in: declarations of the CAD host's assembly automation types (SolidEdge.Assembly.Interop)
// that the parts call and 031_SolidEdgeFrameworkInterop does not declare; implemented
// by stubs/SolidEdgeHost. Partial, so that other files can add members.
#pragma warning disable CS1591
namespace SolidEdge.Assembly.Interop
{
    using System.Collections;
    using SolidEdge.Framework.Interop;

    public partial interface AssemblyDocument : SolidEdgeDocument
    {
        Occurrences Occurrences { get; }
        Relations3d Relations3d { get; }
        FaceStyles FaceStyles { get; }
        void UpdateDocument();
        void UpdateAll();
    }

    public partial interface Occurrences : IEnumerable
    {
        int Count { get; }
        Occurrence Item(object Index);
        [System.Runtime.CompilerServices.IndexerName("Default")] Occurrence this[object Index] { get; }
        Occurrence AddByFilename(string OccurrenceFileName, object ReferenceKey = null);
        Occurrence AddWithTransform(string OccurrenceFileName, double OriginX, double OriginY, double OriginZ, double AngleX, double AngleY, double AngleZ);
    }

    /// <summary>One placed document (part or sub-assembly) of an assembly.</summary>
    public partial interface Occurrence
    {
        string Name { get; set; }
        string OccurrenceFileName { get; }
        object OccurrenceDocument { get; }
        bool Subassembly { get; }
        bool Visible { get; set; }
        object Parent { get; }
        int Type { get; }
        /// <summary>The relations this occurrence takes part in.</summary>
        Relations3d Relations3d { get; }
        void Delete();
        void GetTransform(out double OriginX, out double OriginY, out double OriginZ, out double AngleX, out double AngleY, out double AngleZ);
    }

    /// <summary>A relation between two occurrences (all kinds answer the same members here).</summary>
    public partial interface Relation3d
    {
        string Name { get; }
        int Type { get; }
        bool Suppress { get; set; }
        double Offset { get; set; }
        double RatioValue1 { get; set; }
        double RatioValue2 { get; set; }
        bool IsAttributeSetPresent(string Name);
        void Delete();
    }

    public partial interface CoordinateSystemRelation3d : Relation3d
    {
    }

    public partial interface AssemblyFamilyMember
    {
        string Name { get; }
    }

    public partial interface AssemblyFeaturesExtrudedCutout { string Name { get; } }
    public partial interface AssemblyFeaturesExtrudedProtrusion { string Name { get; } }
    public partial interface AssemblyFeaturesHole { string Name { get; } }
    public partial interface AssemblyFeaturesMirror { string Name { get; } }
    public partial interface AssemblyFeaturesPattern { string Name { get; } }
    public partial interface AssemblyFeaturesRevolvedCutout { string Name { get; } }
    public partial interface AssemblyFeaturesRevolvedProtrusion { string Name { get; } }
    public partial interface AssemblyFeaturesSweptProtrusion { string Name { get; } }
}
