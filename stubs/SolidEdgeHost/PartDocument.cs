// Stand-in (CAD host): part and sheet-metal documents. A part keeps bodies (models) with named
// features (kind, edge-bar name, system name, suppressed state) and reference planes; no geometry.
namespace SolidEdgeHost
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Linq;
    using SEF = SolidEdge.Framework.Interop;
    using SEP = SolidEdge.Part.Interop;

    /// <summary>What part and sheet-metal documents share.</summary>
    public abstract partial class PartBase : Document
    {
        /// <summary>
        /// Builds in-memory part and sheet-metal documents whose feature, body and plane
        /// collections are views over the Model and Feature lists that Model.AddFeature fills. Each
        /// new document gets an empty Models list, three named reference planes and a density
        /// variable set to zero. Typed feature lists pick one body's features by their Kind string,
        /// and index or name lookups go through Collection.Get. No geometry is kept, so the export
        /// and measuring members throw.
        /// </summary>
        protected PartBase(Application application, string name) : base(application, name)
        {
            ModelList = new Models(this);
            RefPlaneList = new RefPlanes();
            foreach (var plane in new[] { "Top (XY)", "Right (YZ)", "Front (XZ)" }) RefPlaneList.List.Add(new RefPlane { Name = plane });
            ((Variables)Variables).SetSystemValue(DensityVariable, 0, (int)SEF.UnitTypeConstants.igUnitDensity);
        }

        /// <summary>The variable holding the density of the part's material (kg/m³; set by MatTable.ApplyMaterial).</summary>
        public const string DensityVariable = "PhysicalProperties_Density";

        public Models ModelList { get; }

        public RefPlanes RefPlaneList { get; }

        public SimplifiedModels SimplifiedModelList { get; } = new SimplifiedModels();

        public SEP.Models Models => ModelList;

        public SEP.RefPlanes RefPlanes => RefPlaneList;

        public SEP.SimplifiedModels SimplifiedModels => SimplifiedModelList;

        /// <summary>The stand-in keeps no sketches: the list is empty.</summary>
        public SEP.ProfileSets ProfileSets { get; } = new ProfileSets();

        public SEP.CoordinateSystems CoordinateSystems { get; } = new CoordinateSystems();

        public SEP.EdgebarFeatures DesignEdgebarFeatures => new EdgebarFeatures(ModelList.List.SelectMany(m => m.List));

        public SEP.EdgebarFeatures FlatPatternEdgebarFeatures => new EdgebarFeatures(Enumerable.Empty<Feature>());

        public bool IsGeometricVersionDirty => Dirty;

        public SEP.PhysicalPropertiesStatusConstants PhysicalPropertiesStatus => SEP.PhysicalPropertiesStatusConstants.sePhysicalPropertiesStatus_None;

        public SEP.AdjustableDefinition AdjustableDefinition => null;

        public SEF.InterDocumentUpdate InterDocumentUpdate { get; } = new InterDocumentUpdate();

        public bool UpdateOnFileSave { get; set; }

        /// <summary>The material name (MechanicalModeling property set).</summary>
        internal string Material => ((PropertySets)Properties).Set("MechanicalModeling").Get("Material");

        /// <summary>
        /// The body is empty in this stub, whereas Solid Edge's Recompute recomputes the part's
        /// features.
        /// </summary>
        public void Recompute()
        {
        }

        public void SaveAsJT(string NewName, object Include_PreciseGeom = null, object Prod_Structure_Option = null, object Export_PMI = null, object Export_CoordinateSystem = null, object Export_3DBodies = null, object NumberofLODs = null, object JTFileUnit = null, object Write_Which_Files = null, object Use_Simplified_TopAsm = null, object Use_Simplified_SubAsm = null, object Use_Simplified_Part = null, object EnableDefaultOutputPath = null, object IncludeSEProperties = null, object Export_VisiblePartsOnly = null, object Export_VisibleConstructionsOnly = null, object RemoveUnsafeCharacters = null, object ExportSEPartFileAsSingleJTFile = null)
        {
            // This stub throws, where Solid Edge writes the document to a JT file.
            throw new NotSupportedException("The host stand-in keeps no geometry to export.");
        }

        public void GetUserPhysicalProperties(out double Volume, out double Area, out double Mass, out Array CenterOfGravity, out Array CenterOfVolume, out Array GlobalMomentsOfInertia, out Array PrincipalMomentsOfInertia, out Array PrincipalAxes, out Array RadiiOfGyration)
        {
            throw new NotSupportedException("The host stand-in keeps no geometry to measure.");
        }
    }

    public partial class PartDocument : PartBase, SEP.PartDocument
    {
        public PartDocument(Application application, string name) : base(application, name)
        {
        }

        public override string Extension => ".par";
        public override string ProgId => "SolidEdge.PartDocument";
        public override SEF.DocumentTypeConstants Type => SEF.DocumentTypeConstants.igPartDocument;

        public void GetGlobalParameter(SEP.PartGlobalConstants Parameter, out object Value)
        {
            // This stub answers only the material parameter and gives null for every other one,
            // whereas Solid Edge returns the asked parameter's value.
            Value = Parameter == SEP.PartGlobalConstants.sePartGlobalMaterial ? Material : null;
        }
    }

    public partial class SheetMetalDocument : PartBase, SEP.SheetMetalDocument
    {
        public SheetMetalDocument(Application application, string name) : base(application, name)
        {
        }

        public override string Extension => ".psm";
        public override string ProgId => "SolidEdge.SheetMetalDocument";
        public override SEF.DocumentTypeConstants Type => SEF.DocumentTypeConstants.igSheetMetalDocument;

        public SEP.FlatPatternModels FlatPatternModels => new FlatPatternModels();

        public void GetGlobalParameter(SEP.SheetMetalGlobalConstants Parameter, out object Value)
        {
            Value = Parameter == SEP.SheetMetalGlobalConstants.seSheetMetalGlobalMaterial ? Material : null;
        }
    }

    [System.Reflection.DefaultMember("Item")]
    public partial class Models : SEP.Models
    {
        private readonly PartBase document;

        internal Models(PartBase document)
        {
            this.document = document;
        }

        public List<Model> List { get; } = new List<Model>();

        public int Count => List.Count;

        public SEP.Model Item(object index) => Collection.Get(List, index, m => m.Name);

        public IEnumerator GetEnumerator() => List.GetEnumerator();

        /// <summary>The body a feature goes into: the first, made on demand.</summary>
        public Model First
        {
            get
            {
                if (List.Count == 0) List.Add(new Model("Model"));
                return List[0];
            }
        }

        public void SaveAsFlatDXFEx(string FileName, object Face, object Edge, object Vertex, bool UseFlatPatternModel)
        {
            // This stub throws, where Solid Edge writes the flat pattern to a DXF file.
            throw new NotSupportedException("The host stand-in keeps no geometry to export.");
        }
    }

    /// <summary>A body with its features in creation order; each typed list shows the features of its kind.</summary>
    public partial class Model : SEP.Model, SEP.SimplifiedModel
    {
        public Model(string name)
        {
            Name = name;
        }

        public string Name { get; }

        public List<Feature> List { get; } = new List<Feature>();

        /// <summary>The feature the model is rolled to (null: none).</summary>
        public Feature RolledTo { get; private set; }

        /// <summary>Adds a feature of a kind (e.g. "ExtrudedProtrusion", "RevolvedCutout", "Pattern").</summary>
        public Feature AddFeature(string kind, string name, string systemName)
        {
            var feature = new Feature(this, kind, name, systemName);
            List.Add(feature);
            return feature;
        }

        private FeatureList Of(string kind) => new FeatureList(List.Where(f => kind == null || f.Kind == kind));

        public SEP.Features Features => Of(null);
        public SEP.ExtrudedProtrusions ExtrudedProtrusions => Of("ExtrudedProtrusion");
        public SEP.ExtrudedCutouts ExtrudedCutouts => Of("ExtrudedCutout");
        public SEP.RevolvedProtrusions RevolvedProtrusions => Of("RevolvedProtrusion");
        public SEP.RevolvedCutouts RevolvedCutouts => Of("RevolvedCutout");
        public SEP.SweptCutouts SweptCutouts => Of("SweptCutout");
        public SEP.HelixCutouts HelixCutouts => Of("HelixCutout");
        public SEP.Patterns Patterns => Of("Pattern");

        public void RollToFeature(object pFeature)
        {
            RolledTo = (Feature)pFeature;
        }
    }

    /// <summary>A feature: its kind, edge-bar name, system name (stays when renamed) and suppressed state.</summary>
    public partial class Feature : SEP.ExtrudedProtrusion, SEP.ExtrudedCutout, SEP.RevolvedProtrusion, SEP.RevolvedCutout, SEP.SweptCutout, SEP.HelixCutout, SEP.Pattern
    {
        private readonly Model model;

        internal Feature(Model model, string kind, string name, string systemName)
        {
            this.model = model;
            Kind = kind;
            Name = name;
            SystemName = systemName;
        }

        public string Kind { get; }
        public string Name { get; set; }
        public string EdgebarName => Name;
        public string SystemName { get; }
        public bool Suppress { get; set; }
        public int Type => (int)SEF.ObjectType.igFeature;

        public void Delete() => model.List.Remove(this);

        public override string ToString() => Name;
    }

    public partial class FeatureList : SEP.Features, SEP.ExtrudedProtrusions, SEP.ExtrudedCutouts, SEP.RevolvedProtrusions, SEP.RevolvedCutouts, SEP.SweptCutouts, SEP.HelixCutouts, SEP.Patterns
    {
        private readonly List<Feature> list;

        internal FeatureList(IEnumerable<Feature> features)
        {
            list = features.ToList();
        }

        public int Count => list.Count;

        /// <summary>By 1-based index, edge-bar name or system name.</summary>
        public object Item(object index)
        {
            if (index is string s)
            {
                var byName = list.FirstOrDefault(f => f.Name == s || f.SystemName == s);
                if (byName != null) return byName;
            }
            return Collection.Get(list, index, f => f.Name);
        }

        [System.Runtime.CompilerServices.IndexerName("Default")]
        public object this[object Index] => Item(Index);

        public IEnumerator GetEnumerator() => list.GetEnumerator();

        SEP.ExtrudedProtrusion SEP.ExtrudedProtrusions.Item(object index) => (Feature)Item(index);
        SEP.ExtrudedCutout SEP.ExtrudedCutouts.Item(object index) => (Feature)Item(index);
        SEP.RevolvedProtrusion SEP.RevolvedProtrusions.Item(object index) => (Feature)Item(index);
        SEP.RevolvedCutout SEP.RevolvedCutouts.Item(object index) => (Feature)Item(index);
        SEP.SweptCutout SEP.SweptCutouts.Item(object index) => (Feature)Item(index);
        SEP.HelixCutout SEP.HelixCutouts.Item(object index) => (Feature)Item(index);
        SEP.Pattern SEP.Patterns.Item(object index) => (Feature)Item(index);
        SEP.ExtrudedProtrusion SEP.ExtrudedProtrusions.this[object index] => (Feature)Item(index);
        SEP.ExtrudedCutout SEP.ExtrudedCutouts.this[object index] => (Feature)Item(index);
        SEP.RevolvedProtrusion SEP.RevolvedProtrusions.this[object index] => (Feature)Item(index);
        SEP.RevolvedCutout SEP.RevolvedCutouts.this[object index] => (Feature)Item(index);
        SEP.SweptCutout SEP.SweptCutouts.this[object index] => (Feature)Item(index);
        SEP.HelixCutout SEP.HelixCutouts.this[object index] => (Feature)Item(index);
        SEP.Pattern SEP.Patterns.this[object index] => (Feature)Item(index);
    }

    [System.Reflection.DefaultMember("Item")]
    public partial class EdgebarFeatures : SEP.EdgebarFeatures
    {
        private readonly List<Feature> list;

        internal EdgebarFeatures(IEnumerable<Feature> features)
        {
            list = features.ToList();
        }

        public int Count => list.Count;

        public object Item(object index) => Collection.Get(list, index, f => f.Name);

        public IEnumerator GetEnumerator() => list.GetEnumerator();
    }

    public partial class SimplifiedModels : SEP.SimplifiedModels
    {
        public List<Model> List { get; } = new List<Model>();

        public int Count => List.Count;

        public SEP.SimplifiedModel Item(object Index) => Collection.Get(List, Index, m => m.Name);


        [System.Runtime.CompilerServices.IndexerName("Default")]

        public SEP.SimplifiedModel this[object Index] => Item(Index);

        public IEnumerator GetEnumerator() => List.GetEnumerator();
    }

    public partial class RefPlanes : SEP.RefPlanes
    {
        public List<RefPlane> List { get; } = new List<RefPlane>();

        public int Count => List.Count;

        public SEP.RefPlane Item(object Index) => Collection.Get(List, Index, p => p.Name);


        [System.Runtime.CompilerServices.IndexerName("Default")]

        public SEP.RefPlane this[object Index] => Item(Index);

        public IEnumerator GetEnumerator() => List.GetEnumerator();

        public bool Visible
        {
            get => List.Any(p => p.Visible);
            set { foreach (var p in List) p.Visible = value; }
        }
    }

    public partial class RefPlane : SEP.RefPlane
    {
        public string Name { get; set; }
        public bool Visible { get; set; } = true;
    }

    /// <summary>The stand-in keeps no coordinate systems: the list is empty.</summary>
    [System.Reflection.DefaultMember("Item")]
    public partial class CoordinateSystems : SEP.CoordinateSystems
    {
        public bool Visible { get; set; }

        public IEnumerator GetEnumerator() => Enumerable.Empty<object>().GetEnumerator();

        public SEP.CoordinateSystem Item(object index) => throw new ArgumentOutOfRangeException(nameof(index), "The document has no coordinate systems.");
    }

    public partial class ProfileSets : SEP.ProfileSets
    {
        public int Count => 0;

        public IEnumerator GetEnumerator() => Enumerable.Empty<object>().GetEnumerator();

        public SEP.ProfileSet Item(object Index) => throw new ArgumentOutOfRangeException(nameof(Index), "The document has no sketches.");


        [System.Runtime.CompilerServices.IndexerName("Default")]

        public SEP.ProfileSet this[object Index] => Item(Index);
    }

    /// <summary>The stand-in keeps no flat patterns: the list is empty.</summary>
    public partial class FlatPatternModels : SEP.FlatPatternModels
    {
        public int Count => 0;

        public IEnumerator GetEnumerator() => Enumerable.Empty<object>().GetEnumerator();

        public SEP.FlatPatternModel Item(object index) => throw new ArgumentOutOfRangeException(nameof(index), "The document has no flat patterns.");
    }

    public partial class InterDocumentUpdate : SEF.InterDocumentUpdate
    {
        public SEF.InterDocumentUpdateMode Mode { get; set; }
    }
}
