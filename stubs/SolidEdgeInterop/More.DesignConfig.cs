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
        void SaveAsPLMXML(string NewName, string Options);
        object NewWindow(object Reserved1, object Reserved2);
    }

    public partial interface Window
    {
        void Close(object SaveChanges, object FileName, object RouteWorkbook);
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

    /// <summary>The rendering properties of a face style that 002 copies from one style to another.</summary>
    public partial interface FaceStyle
    {
        bool AcceptsShadows { get; set; }
        string BumpmapFileName { get; set; }
        double BumpmapHeight { get; set; }
        bool BumpmapInvert { get; set; }
        bool BumpmapMirrorX { get; set; }
        bool BumpmapMirrorY { get; set; }
        double BumpmapOffsetX { get; set; }
        double BumpmapOffsetY { get; set; }
        double BumpmapRotation { get; set; }
        double BumpmapScaleX { get; set; }
        double BumpmapScaleY { get; set; }
        int BumpmapUnits { get; set; }
        bool CastsShadows { get; set; }
        double EmissionBlue { get; set; }
        double EmissionGreen { get; set; }
        double EmissionRed { get; set; }
        int Flags { get; set; }
        double LineWidth { get; set; }
        string Material { get; set; }
        double PointSize { get; set; }
        int PointSizeSpace { get; set; }
        double Reflectivity { get; set; }
        double Refraction { get; set; }
        SeRenderModeType RenderModeType { get; set; }
        int ShaderType { get; set; }
        double Shininess { get; set; }
        double SkyboxAltitude { get; set; }
        double SkyboxAzimuth { get; set; }
        double SkyboxConeAngle { get; set; }
        double SkyboxRoll { get; set; }
        int SkyboxType { get; set; }
        double SpecularBlue { get; set; }
        double SpecularGreen { get; set; }
        double SpecularRed { get; set; }
        int StipplePattern { get; set; }
        double StippleScale { get; set; }
        string TextureFileName { get; set; }
        bool TextureMirrorX { get; set; }
        bool TextureMirrorY { get; set; }
        double TextureOffsetX { get; set; }
        double TextureOffsetY { get; set; }
        bool TextureTransparent { get; set; }
        double TextureTransparentColorBlue { get; set; }
        double TextureTransparentColorGreen { get; set; }
        double TextureTransparentColorRed { get; set; }
        int TextureUnits { get; set; }
        double TextureWeight { get; set; }
        int WidthSpace { get; set; }
        double WireframeColorBlue { get; set; }
        double WireframeColorGreen { get; set; }
        double WireframeColorRed { get; set; }
    }

    /// <summary>The variables a query of the document's variable table gives.</summary>
    [System.Reflection.DefaultMember("Item")]
    public partial interface VariableList : System.Collections.IEnumerable
    {
        int Count { get; }
        object Item(object Index);
    }

    public partial interface InterDocumentUpdate
    {
        void Update(InterDocumentUpdateMode Mode);
        void GetFilesToUpdate(out System.Array FileList, object Reserved = null);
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
        /// <summary>The translation settings file for drawing exchange formats.</summary>
        string AutoCadConfigFile { get; set; }
    }
}

namespace SolidEdge.Assembly.Interop
{
    using System;

    /// <summary>
    /// Assembly members 002 calls. The collections it only reaches through (reference-plane and
    /// construction display, copies, family members, features, model, properties, configurations,
    /// physical properties, structural frames) are late-bound (dynamic), as the host hands them.
    /// </summary>
    public partial interface AssemblyDocument
    {
        /// <summary>
        /// Like the other interfaces in this stub, AssemblyDocument has no ComImport or Guid
        /// attribute, unlike the host's interop type. Only a .NET class that implements it can be
        /// cast to it, not a COM document of the host.
        /// </summary>
        SolidEdge.Framework.Interop.HighlightSets HighlightSets { get; }
        SolidEdge.Framework.Interop.InterDocumentUpdate InterDocumentUpdate { get; }
        string DisplayName { get; }
        bool InPlaceActivated { get; }
        bool IsFileAlternatePositionByDocument { get; }
        bool IsFileFamilyByDocument { get; }
        dynamic AsmRefPlanes { get; }
        dynamic Constructions { get; }
        dynamic CoordinateSystems { get; }
        dynamic Layouts { get; }
        dynamic AssemblyCopies { get; }
        dynamic AssemblyFamilyMembers { get; }
        dynamic AssemblyFeatures { get; }
        dynamic AssemblyModel { get; }
        dynamic AssemblyProperties { get; }
        dynamic Configurations { get; }
        dynamic PhysicalProperties { get; }
        dynamic StructuralFrames { get; }
        void BindKeyToObject(ref Array ReferenceKey, out object Object);
        object CreateReference(object Occurrence, object Entity);
        void CreateFamilyFile(string MemberName, string FileName, bool Overwrite);
        void CreatePreview();
        void GetSuppressedComponents(AssemblyComponentTypeConstants Type, out int NumComponents, out Array Components);
        void SetSuppressComponent(Occurrence Occurrence, out SuppressComponent SuppressComponent);
        void MeasureDistance(object Object1, object Object2, SolidEdge.Part.Interop.MeasureDistanceTypeConstants DistanceType, out double Distance, out double DeltaX, out double DeltaY, out double DeltaZ, ref Array Point1, ref Array Point2);
        void MeasureAngle(object Object1, object Object2, out double Angle, out double SupplementaryAngle, object Object3);
        void Range(out double x1, out double y1, out double z1, out double x2, out double y2, out double z2);
        void SaveAsJT(string NewName, object Include, object TriangulationLevel, object IncludePMI, object IncludeSketches, object IncludeConstructions, object IncludeRefPlanes, object IncludeCoordinateSystems, object IncludeEdges, object IncludeHiddenParts, object SeparateLayers, object Author, object Comment, object ExportSelected, object ExportMaterials, object ExportColors, object Precision, object Units);
        void UpdatePathfinder(AssemblyPathfinderUpdateConstants Update);
        void UpdateStructureCache(UpdateStructureCacheConstants Mode);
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
        dynamic TopLevelDocument { get; }
        /// <summary>The occurrences inside a sub-assembly occurrence (late-bound).</summary>
        dynamic SubOccurrences { get; }
        dynamic InternalComponent { get; }
        bool HasSuppressionVariable();
        void AddSuppressionVariable();
        SolidEdge.Framework.Interop.variable GetSuppressionVariable();
        AdjustablePart GetAdjustablePart();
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

namespace SolidEdge.FrameworkSupport.Interop
{
    using System;

    public enum DimTypeConstants { igDimTypeLinear = 1, igDimTypeRadial, igDimTypeAngular, igDimTypeRDiameter, igDimTypeCDiameter, igDimTypeSDiameter, igDimTypeArcAngle }

    public enum DimStatusConstants { seDimStatusDriving = 1, seDimStatusDriven, seNonDrivablePMI }

    /// <summary>A dimension of a document as the variable table lists it beside the variables.</summary>
    public partial interface Dimension
    {
        string DisplayName { get; }
        string SystemName { get; }
        double Value { get; set; }
        string Formula { get; set; }
        int UnitsType { get; }
        bool Constraint { get; set; }
        bool IsReadOnly { get; }
        DimTypeConstants DimensionType { get; }
        DimStatusConstants StatusOfDimension { get; }
        string GetComment();
        void GetValueDiscreteValues(out Array DiscreteValues);
        void UpdateStatus();
    }
}
