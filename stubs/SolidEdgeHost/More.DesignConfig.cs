// Stand-in (CAD host) for 002_GardeFen: the add-in storage of a document. Each add-in gets a storage
// by name (doc["Name", 0]) holding streams; the streams are kept in the document's records, one
// "addinstream <add-in> <stream> <base64 bytes>" record each, so they are saved and opened with it.
namespace SolidEdgeHost
{
    using System;
    using System.Collections.Generic;
    using System.IO;
    using System.Linq;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;
    using FILETIME = System.Runtime.InteropServices.ComTypes.FILETIME;
    using STATSTG = System.Runtime.InteropServices.ComTypes.STATSTG;

    public abstract partial class Document
    {
        private readonly Dictionary<string, AddInStorage> addInStorages = new Dictionary<string, AddInStorage>(StringComparer.OrdinalIgnoreCase);

        /// <summary>Writes the document to another file; the document keeps its own file name.</summary>
        public void SaveCopyAs(string NewName) => DocumentFile.Write(this, System.IO.Path.GetFullPath(NewName));

        public void SaveAsPLMXML(string NewName, string Options) => throw new NotSupportedException("The host stand-in does not write PLM XML.");

        /// <summary>The document's window (the stand-in has one window a document).</summary>
        public object NewWindow(object Reserved1, object Reserved2) => Window;

        public object this[string AddInName, int grfMode]
        {
            get
            {
                if (!addInStorages.TryGetValue(AddInName, out var storage))
                    addInStorages[AddInName] = storage = new AddInStorage(this, AddInName);
                return storage;
            }
        }
    }

    /// <summary>The streams of one add-in in a document (sub-storages are not kept).</summary>
    public partial class AddInStorage : IStorage
    {
        internal const string RecordKind = "addinstream";
        private const int STG_E_FILENOTFOUND = unchecked((int)0x80030002);
        private const int STG_E_FILEALREADYEXISTS = unchecked((int)0x80030050);
        private const int STGM_CREATE = 0x1000;
        private readonly Document document;

        internal AddInStorage(Document document, string name)
        {
            this.document = document;
            Name = name;
        }

        public string Name { get; }

        private string[] Record(string stream) => document.OtherRecords.FirstOrDefault(r => r.Length >= 4 && r[0] == RecordKind && r[1] == Name && r[2] == stream);

        internal byte[] Read(string stream) => Convert.FromBase64String(Record(stream)[3]);

        internal void Write(string stream, byte[] bytes)
        {
            var record = Record(stream);
            if (record == null) document.OtherRecords.Add(new[] { RecordKind, Name, stream, Convert.ToBase64String(bytes) });
            else record[3] = Convert.ToBase64String(bytes);
            document.Dirty = true;
        }

        public void CreateStream(string pwcsName, int grfMode, int reserved1, int reserved2, out IStream ppstm)
        {
            // Only the STGM_CREATE bit of grfMode is read, and OpenStream ignores grfMode
            // entirely. The stub opens streams whatever access or sharing bits are passed, whereas
            // the compound-file IStorage rejects a stream that is not opened with
            // STGM_SHARE_EXCLUSIVE.
            if (Record(pwcsName) != null && (grfMode & STGM_CREATE) == 0)
                throw new COMException("The stream exists.", STG_E_FILEALREADYEXISTS);
            Write(pwcsName, new byte[0]);
            ppstm = new AddInStream(this, pwcsName);
        }

        public void OpenStream(string pwcsName, IntPtr reserved1, int grfMode, int reserved2, out IStream ppstm)
        {
            if (Record(pwcsName) == null)
                throw new COMException("No stream " + pwcsName + ".", STG_E_FILENOTFOUND);
            ppstm = new AddInStream(this, pwcsName);
        }

        public void DestroyElement(string pwcsName)
        {
            var record = Record(pwcsName) ?? throw new COMException("No stream " + pwcsName + ".", STG_E_FILENOTFOUND);
            document.OtherRecords.Remove(record);
            document.Dirty = true;
        }

        public void Commit(int grfCommitFlags)
        {
        }

        public void Revert()
        {
        }

        public void CreateStorage(string pwcsName, int grfMode, int reserved1, int reserved2, out IStorage ppstg) => throw new NotSupportedException("The host stand-in keeps no sub-storages.");

        public void OpenStorage(string pwcsName, IStorage pstgPriority, int grfMode, IntPtr snbExclude, int reserved, out IStorage ppstg) => throw new NotSupportedException("The host stand-in keeps no sub-storages.");

        /// <summary>
        /// CopyTo, MoveElementTo and EnumElements throw NotSupportedException in this stub. An OLE
        /// compound-file storage copies, moves and enumerates its elements, so code that lists an
        /// add-in's streams through EnumElements fails here but not against a real storage.
        /// </summary>
        public void CopyTo(int ciidExclude, Guid[] rgiidExclude, IntPtr snbExclude, IStorage pstgDest) => throw new NotSupportedException();

        public void MoveElementTo(string pwcsName, IStorage pstgDest, string pwcsNewName, int grfFlags) => throw new NotSupportedException();

        public void EnumElements(int reserved1, IntPtr reserved2, int reserved3, out object ppenum) => throw new NotSupportedException();

        public void RenameElement(string pwcsOldName, string pwcsNewName)
        {
            // Nothing checks whether pwcsNewName is already taken. Renaming onto an existing
            // stream leaves two records with that name, and Record then finds only the first.
            // IStorage.RenameElement instead fails with STG_E_FILEALREADYEXISTS in that case.
            var record = Record(pwcsOldName) ?? throw new COMException("No stream " + pwcsOldName + ".", STG_E_FILENOTFOUND);
            record[2] = pwcsNewName;
        }

        public void SetElementTimes(string pwcsName, FILETIME pctime, FILETIME patime, FILETIME pmtime)
        {
        }

        public void SetClass(ref Guid clsid)
        {
        }

        public void SetStateBits(int grfStateBits, int grfMask)
        {
        }

        public void Stat(out STATSTG pstatstg, int grfStatFlag) => pstatstg = new STATSTG { pwcsName = Name, type = 1 };
    }

    /// <summary>One stream of an add-in storage; what is written goes to the document at once.</summary>
    public partial class AddInStream : IStream
    {
        private readonly AddInStorage storage;
        private readonly string name;
        private readonly MemoryStream data;

        internal AddInStream(AddInStorage storage, string name)
        {
            this.storage = storage;
            this.name = name;
            data = new MemoryStream();
            var bytes = storage.Read(name);
            data.Write(bytes, 0, bytes.Length);
            data.Position = 0;
        }

        private void Store() => storage.Write(name, data.ToArray());

        public void Read(byte[] pv, int cb, IntPtr pcbRead)
        {
            int read = data.Read(pv, 0, Math.Min(cb, pv.Length));
            if (pcbRead != IntPtr.Zero) Marshal.WriteInt32(pcbRead, read);
        }

        public void Write(byte[] pv, int cb, IntPtr pcbWritten)
        {
            data.Write(pv, 0, cb);
            Store();
            if (pcbWritten != IntPtr.Zero) Marshal.WriteInt32(pcbWritten, cb);
        }

        public void Seek(long dlibMove, int dwOrigin, IntPtr plibNewPosition)
        {
            long position = data.Seek(dlibMove, (SeekOrigin)dwOrigin);
            if (plibNewPosition != IntPtr.Zero) Marshal.WriteInt64(plibNewPosition, position);
        }

        public void SetSize(long libNewSize)
        {
            data.SetLength(libNewSize);
            Store();
        }

        /// <summary>
        /// CopyTo throws in this stub. IStream.CopyTo copies cb bytes from the current seek
        /// position into the destination stream and advances both seek pointers.
        /// </summary>
        public void CopyTo(IStream pstm, long cb, IntPtr pcbRead, IntPtr pcbWritten) => throw new NotSupportedException();

        public void Commit(int grfCommitFlags) => Store();

        public void Revert()
        {
        }

        public void LockRegion(long libOffset, long cb, int dwLockType)
        {
        }

        public void UnlockRegion(long libOffset, long cb, int dwLockType)
        {
        }

        public void Stat(out STATSTG pstatstg, int grfStatFlag) => pstatstg = new STATSTG { pwcsName = name, type = 2, cbSize = data.Length };

        /// <summary>
        /// The clone rereads the stored bytes into its own MemoryStream and starts at position 0.
        /// As a result, later writes through either stream are not seen by the other. IStream.Clone
        /// instead starts at the original's current seek position, and both objects see the same
        /// bytes, including each other's writes.
        /// </summary>
        public void Clone(out IStream ppstm) => ppstm = new AddInStream(storage, name);
    }
}

namespace SolidEdgeHost
{
    using System;
    using System.IO;
    using System.Linq;
    using SEF = SolidEdge.Framework.Interop;

    // Stand-in (CAD host) members for 002_GardeFen beside the host's own: variables, summary
    // information, property types, selection display, template folder, occurrences.

    public partial class Variable
    {
        public string SystemName => Name;

        /// <summary>A variable whose value comes from a formula can't be set directly.</summary>
        public bool IsReadOnly => !string.IsNullOrEmpty(Formula);

        public bool IsSuppressVariable { get; set; }

        public string Comment { get; set; } = "";

        public string GetComment() => Comment;

        /// <summary>The discrete values a variable may take (none are kept: an empty list).</summary>
        public void GetValueDiscreteValues(out Array DiscreteValues) => DiscreteValues = new double[0];
    }

    public partial class SummaryInfo
    {
        private Properties DocumentSummary => sets.Set("DocumentSummaryInformation");

        public string Category { get => DocumentSummary.Get("Category"); set => DocumentSummary.Put("Category", value); }
    }

    public partial class Property
    {
        /// <summary>The value's OLE variant type (VT_I4 3, VT_R8 5, VT_DATE 7, VT_BOOL 11, VT_LPWSTR 31).</summary>
        public int Type
        {
            get
            {
                switch (Value)
                {
                    case int _: return 3;
                    case double _: return 5;
                    case DateTime _: return 7;
                    case bool _: return 11;
                    default: return 31;
                }
            }
        }
    }

    /// <summary>The highlight sets of an assembly: objects kept with a colour (the stand-in draws nothing).</summary>
    public partial class HighlightSets : SEF.HighlightSets
    {
        public System.Collections.Generic.List<HighlightSet> List { get; } = new System.Collections.Generic.List<HighlightSet>();

        public int Count => List.Count;

        public SEF.HighlightSet Add()
        {
            var set = new HighlightSet(this);
            List.Add(set);
            return set;
        }
    }

    public partial class HighlightSet : SEF.HighlightSet
    {
        private readonly HighlightSets owner;

        internal HighlightSet(HighlightSets owner)
        {
            this.owner = owner;
        }

        public System.Collections.Generic.List<object> Items { get; } = new System.Collections.Generic.List<object>();

        public int Count => Items.Count;

        /// <summary>The colour as 0x00BBGGRR.</summary>
        public int Color { get; set; }

        /// <summary>How often the set was drawn (the stand-in has no graphics window).</summary>
        public int DrawCount { get; private set; }

        public object Item(int Index) => Items[Index - 1];

        public void AddItem(object Dispatch)
        {
            if (!Items.Contains(Dispatch)) Items.Add(Dispatch);
        }

        public void RemoveAll() => Items.Clear();

        public void Draw() => DrawCount++;

        public void Delete() => owner.List.Remove(this);
    }

    /// <summary>
    /// Assembly members for 002. The stand-in has no geometry, features, configurations, families or
    /// suppressed components: the late-bound collections are empty, measuring uses occurrence origins,
    /// and the file exports the host can't make say so.
    /// </summary>
    public partial class AssemblyDocument
    {
        private HighlightSets highlightSets;
        private readonly AssemblyExtras extras = new AssemblyExtras();

        public SEF.HighlightSets HighlightSets => highlightSets ?? (highlightSets = new HighlightSets());
        public SEF.InterDocumentUpdate InterDocumentUpdate { get; } = new InterDocumentUpdate();
        public string DisplayName => Name;
        public bool InPlaceActivated => false;
        public bool IsFileAlternatePositionByDocument => false;
        public bool IsFileFamilyByDocument => false;
        public dynamic AsmRefPlanes => extras.RefPlanes;
        public dynamic Constructions => extras.Constructions;
        public dynamic CoordinateSystems => extras.CoordinateSystems;
        public dynamic Layouts => extras.Layouts;
        public dynamic AssemblyCopies => extras.Copies;
        public dynamic AssemblyFamilyMembers => extras.FamilyMembers;
        public dynamic AssemblyFeatures => extras.Features;
        public dynamic AssemblyModel => extras.Model;
        public dynamic AssemblyProperties => extras.Properties;
        public dynamic Configurations => extras.Configurations;
        public dynamic PhysicalProperties => extras.PhysicalProperties;
        public dynamic StructuralFrames => extras.StructuralFrames;

        /// <summary>The object of a reference key (an occurrence's key is its Key in UTF-8, see Occurrence.GetReferenceKey).</summary>
        public void BindKeyToObject(ref Array ReferenceKey, out object Object)
        {
            var name = System.Text.Encoding.UTF8.GetString(ReferenceKey.Cast<byte>().ToArray());
            Object = OccurrenceList.List.FirstOrDefault(o => o.Key == name) ?? throw new System.Runtime.InteropServices.COMException("No object has the reference key " + name + ".");
        }

        public object CreateReference(object Occurrence, object Entity) => new Reference(Occurrence, Entity);

        public void CreateFamilyFile(string MemberName, string FileName, bool Overwrite) => throw new NotSupportedException("The host stand-in keeps no assembly families.");

        public void CreatePreview()
        {
        }

        public void GetSuppressedComponents(SolidEdge.Assembly.Interop.AssemblyComponentTypeConstants Type, out int NumComponents, out Array Components)
        {
            NumComponents = 0;
            Components = new object[0];
        }

        public void SetSuppressComponent(SolidEdge.Assembly.Interop.Occurrence Occurrence, out SolidEdge.Assembly.Interop.SuppressComponent SuppressComponent) => SuppressComponent = null;

        private static double[] Origin(object o)
        {
            if (o is Occurrence occ) return occ.Transform.Take(3).ToArray();
            throw new NotSupportedException("The host stand-in measures between occurrences only.");
        }

        /// <summary>The distance between the origins of two occurrences.</summary>
        public void MeasureDistance(object Object1, object Object2, SolidEdge.Part.Interop.MeasureDistanceTypeConstants DistanceType, out double Distance, out double DeltaX, out double DeltaY, out double DeltaZ, ref Array Point1, ref Array Point2)
        {
            var a = Origin(Object1);
            var b = Origin(Object2);
            DeltaX = b[0] - a[0]; DeltaY = b[1] - a[1]; DeltaZ = b[2] - a[2];
            Distance = Math.Sqrt(DeltaX * DeltaX + DeltaY * DeltaY + DeltaZ * DeltaZ);
            Point1 = a;
            Point2 = b;
        }

        /// <summary>The angle at the origin of the third occurrence (or of the model) between the origins of the first two.</summary>
        public void MeasureAngle(object Object1, object Object2, out double Angle, out double SupplementaryAngle, object Object3)
        {
            var a = Origin(Object1);
            var b = Origin(Object2);
            var c = Object3 == null || Object3 == System.Type.Missing ? new double[3] : Origin(Object3);
            var u = new[] { a[0] - c[0], a[1] - c[1], a[2] - c[2] };
            var v = new[] { b[0] - c[0], b[1] - c[1], b[2] - c[2] };
            double nu = Math.Sqrt(u.Sum(x => x * x)), nv = Math.Sqrt(v.Sum(x => x * x));
            Angle = nu == 0 || nv == 0 ? 0 : Math.Acos(Math.Max(-1, Math.Min(1, (u[0] * v[0] + u[1] * v[1] + u[2] * v[2]) / (nu * nv))));
            SupplementaryAngle = Math.PI - Angle;
        }

        /// <summary>The box around the occurrence origins.</summary>
        public void Range(out double x1, out double y1, out double z1, out double x2, out double y2, out double z2)
        {
            var points = OccurrenceList.List.Select(o => o.Transform).DefaultIfEmpty(new double[6]).ToList();
            x1 = points.Min(p => p[0]); y1 = points.Min(p => p[1]); z1 = points.Min(p => p[2]);
            x2 = points.Max(p => p[0]); y2 = points.Max(p => p[1]); z2 = points.Max(p => p[2]);
        }

        public void SaveAsJT(string NewName, object Include, object TriangulationLevel, object IncludePMI, object IncludeSketches, object IncludeConstructions, object IncludeRefPlanes, object IncludeCoordinateSystems, object IncludeEdges, object IncludeHiddenParts, object SeparateLayers, object Author, object Comment, object ExportSelected, object ExportMaterials, object ExportColors, object Precision, object Units)
            => throw new NotSupportedException("The host stand-in has no geometry to export as JT.");

        public void UpdatePathfinder(SolidEdge.Assembly.Interop.AssemblyPathfinderUpdateConstants Update)
        {
        }

        public void UpdateStructureCache(SolidEdge.Assembly.Interop.UpdateStructureCacheConstants Mode)
        {
        }
    }

    /// <summary>A reference to an entity inside an occurrence.</summary>
    public partial class Reference : SEF.Reference
    {
        public Reference(object parent, object entity)
        {
            Parent = parent;
            Object = entity;
        }

        public object Object { get; }
        public object Parent { get; }
    }

    /// <summary>The late-bound collections of an assembly; the stand-in keeps none of their content.</summary>
    public partial class AssemblyExtras
    {
        public DisplaySwitch RefPlanes { get; } = new DisplaySwitch();
        public DisplaySwitch Constructions { get; } = new DisplaySwitch();
        public DisplaySwitch CoordinateSystems { get; } = new DisplaySwitch();
        public DisplaySwitch Layouts { get; } = new DisplaySwitch();
        public EmptyCollection Copies { get; } = new EmptyCollection();
        public FamilyMembers FamilyMembers { get; } = new FamilyMembers();
        public Recomputable Features { get; } = new Recomputable();
        public Recomputable Model { get; } = new Recomputable();
        public AssemblyPropertiesStandIn Properties { get; } = new AssemblyPropertiesStandIn();
        public ConfigurationsStandIn Configurations { get; } = new ConfigurationsStandIn();
        public PhysicalPropertiesStandIn PhysicalProperties { get; } = new PhysicalPropertiesStandIn();
        public StructuralFramesStandIn StructuralFrames { get; } = new StructuralFramesStandIn();
    }

    public partial class DisplaySwitch
    {
        public bool Visible { get; set; }
    }

    public partial class EmptyCollection : System.Collections.IEnumerable
    {
        public int Count => 0;
        public int CountEx => 0;
        public object Item(int Index) => throw new ArgumentOutOfRangeException(nameof(Index), "The collection is empty.");
        public System.Collections.IEnumerator GetEnumerator() => Enumerable.Empty<object>().GetEnumerator();
    }

    public partial class FamilyMembers : EmptyCollection
    {
        public string ActiveMember => "";
        public void ActivateMember(string MemberName) => throw new InvalidOperationException("The assembly has no family member " + MemberName + ".");
    }

    public partial class Recomputable
    {
        public int RecomputeCount { get; private set; }
        public EmptyCollection Features { get; } = new EmptyCollection();
        public void Recompute() => RecomputeCount++;
    }

    public partial class AssemblyPropertiesStandIn
    {
        public EmptyCollection DefaultCustomOccurrenceProperties { get; } = new EmptyCollection();
        public void LoadCustomOccurrenceProperties()
        {
        }
    }

    public partial class ConfigurationsStandIn : EmptyCollection
    {
        public object Add(string Name) => throw new NotSupportedException("The host stand-in keeps no assembly configurations.");
        public void GetConfigComponentList(string Name, ref Array Components) => throw new ArgumentException("No configuration " + Name + ".");
    }

    /// <summary>Physical properties of an assembly without geometry: empty, zero mass.</summary>
    public partial class PhysicalPropertiesStandIn
    {
        public bool IsUpToDate => true;
        public void Update()
        {
        }
        public void GetAssemblyPhysicalProperties(out double Mass, out double Volume, out double Area, ref Array CenterOfMass, ref Array CenterOfVolume, ref Array Centroids, ref Array MomentsOfInertia, ref Array PrincipalMoments, ref Array PrincipalAxes, ref Array RadiiOfGyration, ref Array Axes, out bool AssemblyIsEmpty, out bool PropertiesAreCurrent)
        {
            Mass = Volume = Area = 0;
            AssemblyIsEmpty = true;
            PropertiesAreCurrent = true;
        }
    }

    public partial class StructuralFramesStandIn : EmptyCollection
    {
        public object GetStructuralFrameByOccurrence(object Occurrence) => null;
    }

    /// <summary>The rendering properties of a face style, kept as given (the stand-in renders nothing).</summary>
    public partial class FaceStyle
    {
        public bool AcceptsShadows { get; set; }
        public string BumpmapFileName { get; set; }
        public double BumpmapHeight { get; set; }
        public bool BumpmapInvert { get; set; }
        public bool BumpmapMirrorX { get; set; }
        public bool BumpmapMirrorY { get; set; }
        public double BumpmapOffsetX { get; set; }
        public double BumpmapOffsetY { get; set; }
        public double BumpmapRotation { get; set; }
        public double BumpmapScaleX { get; set; }
        public double BumpmapScaleY { get; set; }
        public int BumpmapUnits { get; set; }
        public bool CastsShadows { get; set; }
        public double EmissionBlue { get; set; }
        public double EmissionGreen { get; set; }
        public double EmissionRed { get; set; }
        public int Flags { get; set; }
        public double LineWidth { get; set; }
        public string Material { get; set; }
        public double PointSize { get; set; }
        public int PointSizeSpace { get; set; }
        public double Reflectivity { get; set; }
        public double Refraction { get; set; }
        public SEF.SeRenderModeType RenderModeType { get; set; }
        public int ShaderType { get; set; }
        public double Shininess { get; set; }
        public double SkyboxAltitude { get; set; }
        public double SkyboxAzimuth { get; set; }
        public double SkyboxConeAngle { get; set; }
        public double SkyboxRoll { get; set; }
        public int SkyboxType { get; set; }
        public double SpecularBlue { get; set; }
        public double SpecularGreen { get; set; }
        public double SpecularRed { get; set; }
        public int StipplePattern { get; set; }
        public double StippleScale { get; set; }
        public string TextureFileName { get; set; }
        public bool TextureMirrorX { get; set; }
        public bool TextureMirrorY { get; set; }
        public double TextureOffsetX { get; set; }
        public double TextureOffsetY { get; set; }
        public bool TextureTransparent { get; set; }
        public double TextureTransparentColorBlue { get; set; }
        public double TextureTransparentColorGreen { get; set; }
        public double TextureTransparentColorRed { get; set; }
        public int TextureUnits { get; set; }
        public double TextureWeight { get; set; }
        public int WidthSpace { get; set; }
        public double WireframeColorBlue { get; set; }
        public double WireframeColorGreen { get; set; }
        public double WireframeColorRed { get; set; }
    }

    public partial class VariableList : SEF.VariableList
    {
    }

    public partial class Window
    {
        /// <summary>A document's only window closes with the document.</summary>
        public void Close(object SaveChanges, object FileName, object RouteWorkbook) => ((SEF.SolidEdgeDocument)Document).Close(SaveChanges, FileName, RouteWorkbook);
    }

    public partial class Documents
    {
        public string AutoCadConfigFile { get; set; } = "";
    }

    public partial class InterDocumentUpdate
    {
        public void Update(SEF.InterDocumentUpdateMode Mode)
        {
        }

        /// <summary>The files out of date with their references (none: the stand-in updates at once).</summary>
        public void GetFilesToUpdate(out Array FileList, object Reserved) => FileList = new string[0];
    }

    public partial class SelectSet
    {
        /// <summary>True while the add-ins asked the host not to redraw the selection.</summary>
        public bool DisplaySuspended { get; private set; }

        public void SuspendDisplay() => DisplaySuspended = true;

        public void ResumeDisplay() => DisplaySuspended = false;

        public void RefreshDisplay() => Changed?.Invoke(this, EventArgs.Empty);
    }

    public partial class Documents
    {
        public string TemplatePath => Path.Combine(application.InstallFolder, "Templates");
    }

    /// <summary>
    /// Occurrence members for 002. The stand-in keeps plain values: an occurrence is no adjustable
    /// part, pattern item, copy, family member or internal component; display switches and quantities
    /// are stored; the range is that of the occurrence's origin.
    /// </summary>
    public partial class Occurrence
    {
        public bool IsAdjustablePart => false;
        public bool IsPatternItem => false;
        public bool IsCopy => false;
        public bool IsFamilyOfAssembly => false;
        public bool IsFamilyOfParts => false;
        public bool IsInternalComponent => false;
        public bool IsStructuralFrameItem => false;
        public bool IncludeInBom { get; set; } = true;
        public double Quantity { get; set; } = 1;
        public bool HasNongraphicQuantity => false;
        public double NongraphicQuantity { get; set; }
        public bool Activate { get; set; } = true;
        public bool DisplayConstrCurves { get; set; }
        public bool DisplayConstructions { get; set; }
        public bool DisplayCoordinateSystems { get; set; }
        public bool DisplayReferenceAxes { get; set; }
        public bool DisplayReferencePlanes { get; set; }
        public bool DisplaySketches { get; set; }
        public bool CoordinateSystemsVisible { get; set; }
        public bool ReferencePlanesVisible { get; set; }
        public bool SketchesVisible { get; set; }
        public string Style { get; set; } = "";

        /// <summary>The assembly the occurrence is placed in (the stand-in has no nested placement).</summary>
        public dynamic TopLevelDocument => assembly;

        /// <summary>Occurrences inside this one: the stand-in does not expand sub-assemblies (empty).</summary>
        public dynamic SubOccurrences => new EmptyCollection();

        /// <summary>An occurrence of the stand-in is never an internal component.</summary>
        public dynamic InternalComponent => null;

        private Variable suppressionVariable;

        public bool HasSuppressionVariable() => suppressionVariable != null;

        /// <summary>Adds the variable that suppresses the occurrence (1) or not (0) to the assembly's variables.</summary>
        public void AddSuppressionVariable()
        {
            if (suppressionVariable != null) return;
            var variables = (Variables)assembly.Variables;
            suppressionVariable = (Variable)variables.Add(Name + "_Suppress", "0");
            suppressionVariable.IsSuppressVariable = true;
        }

        public SEF.variable GetSuppressionVariable() => suppressionVariable;

        /// <summary>No occurrence of the stand-in is adjustable.</summary>
        public SolidEdge.Assembly.Interop.AdjustablePart GetAdjustablePart() => null;

        public bool FileMissing() => !File.Exists(OccurrenceFileName);

        public bool IsAlternateComponent() => false;

        public void MakeWritable()
        {
        }

        public void GetOrigin(out double OriginX, out double OriginY, out double OriginZ)
        {
            OriginX = Transform[0]; OriginY = Transform[1]; OriginZ = Transform[2];
        }

        /// <summary>The 4×4 placement matrix (row-major, translation in the last row) from the origin and angles.</summary>
        public void GetMatrix(ref Array Matrix)
        {
            double cx = Math.Cos(Transform[3]), sx = Math.Sin(Transform[3]);
            double cy = Math.Cos(Transform[4]), sy = Math.Sin(Transform[4]);
            double cz = Math.Cos(Transform[5]), sz = Math.Sin(Transform[5]);
            var m = new double[]
            {
                cy * cz, cy * sz, -sy, 0,
                sx * sy * cz - cx * sz, sx * sy * sz + cx * cz, sx * cy, 0,
                cx * sy * cz + sx * sz, cx * sy * sz - sx * cz, cx * cy, 0,
                Transform[0], Transform[1], Transform[2], 1,
            };
            Matrix = m;
        }

        /// <summary>Places the occurrence by a 4×4 matrix as GetMatrix gives it.</summary>
        public void PutMatrix(ref Array Matrix, bool ReplaceRelationships)
        {
            var m = Matrix.Cast<object>().Select(Convert.ToDouble).ToArray();
            if (m.Length < 16) throw new ArgumentException("A placement matrix has 16 values.");
            double ax = Math.Atan2(m[6], m[10]);
            double ay = Math.Asin(Math.Max(-1, Math.Min(1, -m[2])));
            double az = Math.Atan2(m[1], m[0]);
            Transform = new[] { m[12], m[13], m[14], ax, ay, az };
            if (ReplaceRelationships) assembly.RelationList.List.RemoveAll(r => r.Occurrence1 == Name || r.Occurrence2 == Name);
        }

        public void Range(out double x1, out double y1, out double z1, out double x2, out double y2, out double z2)
        {
            x1 = x2 = Transform[0]; y1 = y2 = Transform[1]; z1 = z2 = Transform[2];
        }

        /// <summary>The occurrence's reference key: its Key (the name it had when first asked) in UTF-8 (KeySize is the byte count).</summary>
        public void GetReferenceKey(ref Array ReferenceKey, out object KeySize)
        {
            var bytes = System.Text.Encoding.UTF8.GetBytes(Key);
            ReferenceKey = bytes;
            KeySize = bytes.Length;
        }

        /// <summary>Replaces the file of this occurrence (or of every occurrence of the same file).</summary>
        public void Replace(string NewOccurrenceFileName, bool ReplaceAll)
        {
            var path = Path.GetFullPath(NewOccurrenceFileName);
            var targets = ReplaceAll ? assembly.OccurrenceList.List.Where(o => string.Equals(o.OccurrenceFileName, OccurrenceFileName, StringComparison.OrdinalIgnoreCase)).ToList() : new System.Collections.Generic.List<Occurrence> { this };
            foreach (var o in targets)
            {
                var replacement = new Occurrence(assembly, o.Name, path) { Transform = o.Transform, Visible = o.Visible, Key = o.Key };
                assembly.OccurrenceList.List[assembly.OccurrenceList.List.IndexOf(o)] = replacement;
            }
        }

        public void SwapFamilyMember(string MemberName) => throw new InvalidOperationException("The occurrence " + Name + " is no member of a family.");

        public void GetAllAlternateComponents(out int NumberOfAlternates, out Array AlternateFileNames)
        {
            NumberOfAlternates = 0;
            AlternateFileNames = new string[0];
        }
    }
}
