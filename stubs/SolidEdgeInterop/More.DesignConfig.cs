// Stand-in declarations (CAD host) for 002_GardeFen (the Design Configurator add-in): the add-in
// storage a document hands out by name, and the structured-storage interface (ole32's IStorage,
// which the framework's ComTypes do not declare) through which the add-in reads and writes it.
namespace SolidEdge.Framework.Interop
{
    public partial interface SolidEdgeDocument
    {
        /// <summary>The document's storage kept for the named add-in (an IStorage), created on first use.</summary>
        object this[string AddInName, int grfMode] { get; }
        void SaveCopyAs(string NewName);
    }

    /// <summary>A set of objects the host draws highlighted in a colour.</summary>
    public partial interface HighlightSet
    {
        int Count { get; }
        int Color { get; set; }
        object Item(int Index);
        void AddItem(object Dispatch);
        void RemoveAll();
        void Draw();
        void Delete();
    }

    public partial interface HighlightSets
    {
        int Count { get; }
        HighlightSet Add();
    }

    public partial interface variable
    {
        string SystemName { get; }
        bool IsReadOnly { get; }
        bool IsSuppressVariable { get; }
        string GetComment();
        void GetValueDiscreteValues(out System.Array DiscreteValues);
    }

    public partial interface SummaryInfo
    {
        string Category { get; set; }
    }

    public partial interface Property
    {
        int Type { get; }
    }

    public partial interface SelectSet
    {
        void SuspendDisplay();
        void ResumeDisplay();
        void RefreshDisplay();
    }

    public partial interface Documents
    {
        /// <summary>The folder of the host's templates.</summary>
        string TemplatePath { get; }
    }
}

namespace SolidEdge.Assembly.Interop
{
    using System;

    public partial interface AssemblyDocument
    {
        SolidEdge.Framework.Interop.HighlightSets HighlightSets { get; }
    }

    /// <summary>Occurrence members 002 calls: kinds, display switches, quantities, placement, family and alternates.</summary>
    public partial interface Occurrence
    {
        bool IsAdjustablePart { get; }
        bool IsPatternItem { get; }
        bool IsCopy { get; }
        bool IsFamilyOfAssembly { get; }
        bool IsFamilyOfParts { get; }
        bool IsInternalComponent { get; }
        bool IsStructuralFrameItem { get; }
        bool IncludeInBom { get; set; }
        double Quantity { get; set; }
        bool HasNongraphicQuantity { get; }
        double NongraphicQuantity { get; set; }
        bool Activate { get; set; }
        bool DisplayConstrCurves { get; set; }
        bool DisplayConstructions { get; set; }
        bool DisplayCoordinateSystems { get; set; }
        bool DisplayReferenceAxes { get; set; }
        bool DisplayReferencePlanes { get; set; }
        bool DisplaySketches { get; set; }
        bool CoordinateSystemsVisible { get; set; }
        bool ReferencePlanesVisible { get; set; }
        bool SketchesVisible { get; set; }
        string Style { get; set; }
        object TopLevelDocument { get; }
        bool FileMissing();
        bool IsAlternateComponent();
        void MakeWritable();
        void GetOrigin(out double OriginX, out double OriginY, out double OriginZ);
        void GetMatrix(ref Array Matrix);
        void PutMatrix(ref Array Matrix, bool ReplaceRelationships);
        void Range(out double x1, out double y1, out double z1, out double x2, out double y2, out double z2);
        void GetReferenceKey(ref Array ReferenceKey, out object KeySize);
        void Replace(string NewOccurrenceFileName, bool ReplaceAll);
        void SwapFamilyMember(string MemberName);
        void GetAllAlternateComponents(out int NumberOfAlternates, out Array AlternateFileNames);
    }
}

namespace System.Runtime.InteropServices.ComTypes
{
    using System;
    using System.Runtime.InteropServices;

    /// <summary>ole32's structured storage: a storage holding named streams and sub-storages.</summary>
    [ComImport]
    [Guid("0000000B-0000-0000-C000-000000000046")]
    [InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
    public interface IStorage
    {
        void CreateStream(string pwcsName, int grfMode, int reserved1, int reserved2, out IStream ppstm);
        void OpenStream(string pwcsName, IntPtr reserved1, int grfMode, int reserved2, out IStream ppstm);
        void CreateStorage(string pwcsName, int grfMode, int reserved1, int reserved2, out IStorage ppstg);
        void OpenStorage(string pwcsName, IStorage pstgPriority, int grfMode, IntPtr snbExclude, int reserved, out IStorage ppstg);
        void CopyTo(int ciidExclude, Guid[] rgiidExclude, IntPtr snbExclude, IStorage pstgDest);
        void MoveElementTo(string pwcsName, IStorage pstgDest, string pwcsNewName, int grfFlags);
        void Commit(int grfCommitFlags);
        void Revert();
        void EnumElements(int reserved1, IntPtr reserved2, int reserved3, out object ppenum);
        void DestroyElement(string pwcsName);
        void RenameElement(string pwcsOldName, string pwcsNewName);
        void SetElementTimes(string pwcsName, FILETIME pctime, FILETIME patime, FILETIME pmtime);
        void SetClass(ref Guid clsid);
        void SetStateBits(int grfStateBits, int grfMask);
        void Stat(out STATSTG pstatstg, int grfStatFlag);
    }
}
