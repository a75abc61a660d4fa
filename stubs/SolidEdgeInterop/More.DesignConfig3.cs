// Stand-in (CAD host automation types): the members 002's host helpers call beside those of
// More.DesignConfig.cs/More.DesignConfig2.cs — copied parts of a model, adjustable-part placement,
// the occurrence path of a reference, draft tables, assembly features, the dimension's name
// indexer, the property sets of a closed file and the revision manager that re-links drafts.
// The property sets of a closed file and the revision manager are separate programs of the host
// that are not to be had: their stand-ins here open no file and say so (COMException).
using System;
using System.Collections;
using System.Runtime.InteropServices;

namespace SolidEdge.Part.Interop
{
    public partial interface Model
    {
        /// <summary>The parts copied into this model (part copies).</summary>
        CopiedParts CopiedParts { get; }
    }
}

namespace SolidEdge.Assembly.Interop
{
    public partial interface AssemblyDocument
    {
        /// <summary>The document's name; set renames the document in place.</summary>
        new string Name { get; set; }
    }

    public partial interface Occurrences
    {
        /// <summary>Places a part that adjusts to its surroundings in the assembly.</summary>
        Occurrence AddAsAdjustablePart(string OccurrenceFileName);
    }

    /// <summary>The features made in the assembly itself, by kind.</summary>
    public partial interface AssemblyFeatures
    {
        AssemblyFeaturesExtrudedCutouts AssemblyFeaturesExtrudedCutouts { get; }
        AssemblyFeaturesExtrudedProtrusions ExtrudedProtrusions { get; }
        AssemblyFeaturesHoles AssemblyFeaturesHoles { get; }
        AssemblyFeaturesMirrors AssemblyFeaturesMirrors { get; }
        AssemblyFeaturesPatterns AssemblyFeaturesPatterns { get; }
        AssemblyFeaturesRevolvedCutouts AssemblyFeaturesRevolvedCutouts { get; }
        AssemblyFeaturesRevolvedProtrusions RevolvedProtrusions { get; }
        AssemblyFeaturesSweptProtrusions AssemblyFeaturesSweptProtrusions { get; }
    }
}

namespace SolidEdge.Framework.Interop
{
    public partial interface Reference
    {
        /// <summary>The occurrences from the top assembly down to the referenced entity: the nearest
        /// occurrence (or sub-occurrence), their number, the sub-occurrence index and the whole path.</summary>
        void GetOccurrencesInPath(out object OccurrenceOrSubOccurrence, out int NumberOfOccurrences, out int SubOccurrenceIndex, ref Array OccurrencePath);
    }
}

namespace SolidEdge.Draft.Interop
{
    /// <summary>A table of a draft (parts list, hole table and the like).</summary>
    public partial interface Table
    {
        void Update();
    }
}

namespace SolidEdge.FrameworkSupport.Interop
{
    public partial interface Dimension
    {
        /// <summary>The dimension's default member: its name.</summary>
        [System.Runtime.CompilerServices.IndexerName("Name")]
        string this[object Index] { get; }
    }
}

namespace SolidEdge.PropAuto.Interop
{
    /// <summary>The property sets of a file read without opening it in the application.</summary>
    [ComImport, Guid("AED8FE5F-3129-11D1-BC83-0800360E1E02"), CoClass(typeof(PropertySetsClass))]
    public partial interface PropertySets : IJPropertySets
    {
        /// <summary>A property set of the opened file by name or index.</summary>
        new IJProperties this[object Index] { get; }
    }

    /// <summary>Stand-in: the host's reader of a closed file's properties is not to be had; Open says so.</summary>
    [Guid("AED8FE60-3129-11D1-BC83-0800360E1E02")]
    public class PropertySetsClass : PropertySets
    {
        public void Open(string FileName, object OpenReadOnly = null)
            => throw new COMException("The property sets of a closed file cannot be read here: " + FileName + ".", unchecked((int)0x80004005));
        public int Count => 0;
        public IJProperties this[object Index] => throw new COMException("No file is open.", unchecked((int)0x80004005));
        object IJPropertySets.this[object Index] => this[Index];
        public IEnumerator GetEnumerator() => new object[0].GetEnumerator();
        public void Save() { }
        public void GetFamilyOfAssemblyMemberNames(string FileName, out int MemberCount, out Array MemberNames)
            => throw new COMException("The family members of a closed file cannot be read here: " + FileName + ".", unchecked((int)0x80004005));
        public void Close() { }
    }
}

namespace SolidEdge.RevisionManager.Interop
{
    /// <summary>The revision manager application: opens a file to list and repoint its links.</summary>
    [ComImport, Guid("DF778D1B-0AA4-11D1-BC6E-0800360E1E02"), CoClass(typeof(ApplicationClass))]
    public partial interface Application
    {
        Document Open(string FileName);
        void Quit();
    }

    /// <summary>A file opened by the revision manager with its links.</summary>
    [ComImport, Guid("5CAC1972-0CD0-11D1-BC6F-0800360E1E02")]
    public partial interface Document : IDocAuto
    {
        /// <summary>The document itself as its automation interface (its links through the indexer).</summary>
        IDocAuto DocAuto { get; }
    }

    /// <summary>Stand-in: the host's revision manager is not to be had; Open says so.</summary>
    [Guid("DF778D19-0AA4-11D1-BC6E-0800360E1E02")]
    public class ApplicationClass : Application
    {
        public Document Open(string FileName)
            => throw new COMException("The revision manager is not available to open " + FileName + ".", unchecked((int)0x80004005));
        public void Quit() { }
    }
}
