// Stand-in (CAD host): assembly documents: occurrences (placed files with their placement) and
// relations between them (kind, ratio, offset, attribute-set names).
namespace SolidEdgeHost
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.IO;
    using System.Linq;
    using SEF = SolidEdge.Framework.Interop;
    using SEA = SolidEdge.Assembly.Interop;

    public partial class AssemblyDocument : Document, SEA.AssemblyDocument
    {
        public AssemblyDocument(Application application, string name) : base(application, name)
        {
            OccurrenceList = new Occurrences(this);
            RelationList = new Relations3d();
        }

        public override string Extension => ".asm";
        public override string ProgId => "SolidEdge.AssemblyDocument";
        public override SEF.DocumentTypeConstants Type => SEF.DocumentTypeConstants.igAssemblyDocument;

        public Occurrences OccurrenceList { get; }

        public Relations3d RelationList { get; }

        public SEA.Occurrences Occurrences => OccurrenceList;

        public SEA.Relations3d Relations3d => RelationList;

        /// <summary>
        /// Does nothing in this stub, unlike the host, which recomputes the assembly document here;
        /// occurrences and relations are only stored and never solved.
        /// </summary>
        public void UpdateDocument()
        {
        }

        /// <summary>
        /// Also empty here, whereas the host updates the whole assembly; nothing is reread from the
        /// placed files.
        /// </summary>
        public void UpdateAll()
        {
        }
    }

    public partial class Occurrences : SEA.Occurrences
    {
        private readonly AssemblyDocument assembly;

        internal Occurrences(AssemblyDocument assembly)
        {
            this.assembly = assembly;
        }

        public List<Occurrence> List { get; } = new List<Occurrence>();

        public int Count => List.Count;

        public SEA.Occurrence Item(object Index) => Collection.Get(List, Index, o => o.Name);


        [System.Runtime.CompilerServices.IndexerName("Default")]

        public SEA.Occurrence this[object Index] => Item(Index);

        public IEnumerator GetEnumerator() => List.GetEnumerator();

        public SEA.Occurrence AddByFilename(string OccurrenceFileName, object ReferenceKey = null)
        {
            return AddWithTransform(OccurrenceFileName, 0, 0, 0, 0, 0, 0);
        }

        /// <summary>Places a file; its name is the file name with a running number (e.g. "gear.par:1").</summary>
        public SEA.Occurrence AddWithTransform(string OccurrenceFileName, double OriginX, double OriginY, double OriginZ, double AngleX, double AngleY, double AngleZ)
        {
            string path = Path.GetFullPath(OccurrenceFileName);
            if (!File.Exists(path)) throw new FileNotFoundException("The file to place is not there.", path);
            string file = Path.GetFileName(path);
            int n = List.Count(o => string.Equals(Path.GetFileName(o.OccurrenceFileName), file, StringComparison.OrdinalIgnoreCase)) + 1;
            var occurrence = Add(file + ":" + n, path);
            occurrence.Transform = new[] { OriginX, OriginY, OriginZ, AngleX, AngleY, AngleZ };
            assembly.Dirty = true;
            return occurrence;
        }

        public Occurrence Add(string name, string path)
        {
            var occurrence = new Occurrence(assembly, name, path);
            List.Add(occurrence);
            return occurrence;
        }
    }

    /// <summary>A placed file. Its document is the host's one of that file (the open one, else read from the file when it is placed or loaded), shared with the file's other occurrences.</summary>
    public partial class Occurrence : SEA.Occurrence
    {
        private readonly AssemblyDocument assembly;
        private Document document;

        internal Occurrence(AssemblyDocument assembly, string name, string fileName)
        {
            this.assembly = assembly;
            Name = name;
            this.fileName = fileName;
            document = (assembly.Host?.Documents as Documents)?.Placed(fileName);
        }

        public string Name { get; set; }

        private readonly string fileName;

        /// <summary>The placed file; once its document is loaded, that document's file (a Save As of the document moves the occurrence along).</summary>
        public string OccurrenceFileName => string.IsNullOrEmpty(document?.FullName) ? fileName : document.FullName;

        /// <summary>Origin x, y, z (metres) and angles about x, y, z (radians).</summary>
        public double[] Transform { get; internal set; } = new double[6];

        public object OccurrenceDocument
        {
            get
            {
                if (document == null) document = ((Documents)assembly.Host.Documents).Placed(OccurrenceFileName);
                return document;
            }
        }

        public bool Subassembly => OccurrenceFileName.EndsWith(".asm", StringComparison.OrdinalIgnoreCase);

        public bool Visible { get; set; } = true;

        public object Parent => assembly;

        public SEA.Relations3d Relations3d
        {
            get
            {
                var relations = new Relations3d();
                relations.List.AddRange(assembly.RelationList.List.Where(r => r.Occurrence1 == Name || r.Occurrence2 == Name));
                return relations;
            }
        }

        public int Type => (int)(Subassembly ? SEF.ObjectType.igSubAssembly : SEF.ObjectType.igPart);

        public void Delete()
        {
            assembly.OccurrenceList.List.Remove(this);
            assembly.RelationList.List.RemoveAll(r => r.Occurrence1 == Name || r.Occurrence2 == Name);
        }

        public void GetTransform(out double OriginX, out double OriginY, out double OriginZ, out double AngleX, out double AngleY, out double AngleZ)
        {
            OriginX = Transform[0]; OriginY = Transform[1]; OriginZ = Transform[2];
            AngleX = Transform[3]; AngleY = Transform[4]; AngleZ = Transform[5];
        }

        public override string ToString() => Name;
    }

    [System.Reflection.DefaultMember("Item")]
    public partial class Relations3d : SEA.Relations3d
    {
        public List<Relation3d> List { get; } = new List<Relation3d>();

        public int Count => List.Count;

        public object Item(object Index) => Collection.Get(List, Index, r => r.Name);

        public IEnumerator GetEnumerator() => List.GetEnumerator();

        /// <summary>Adds a relation of a kind (e.g. "Mate", "Axial", "Gear") between two occurrences (by name).</summary>
        public Relation3d Add(string kind, string occurrence1, string occurrence2)
        {
            var relation = new Relation3d { Owner = this, Kind = kind, Name = kind + (List.Count + 1), Occurrence1 = occurrence1, Occurrence2 = occurrence2 };
            List.Add(relation);
            return relation;
        }

        public SEA.CoordinateSystemRelation3d AddCoordinateSystem(object pCoordSystem1, object pCoordSystem2)
        {
            return Add("CoordinateSystem", Convert.ToString(pCoordSystem1), Convert.ToString(pCoordSystem2));
        }
    }

    /// <summary>A relation: kind, the two occurrences, ratio, offset, suppressed state and attribute-set names.</summary>
    public partial class Relation3d : SEA.Relation3d, SEA.CoordinateSystemRelation3d
    {
        public string Name { get; set; }
        public string Kind { get; set; }
        public string Occurrence1 { get; set; }
        public string Occurrence2 { get; set; }
        public int Type => (int)SEF.ObjectType.igRelation;
        public bool Suppress { get; set; }
        public double Offset { get; set; }
        public double RatioValue1 { get; set; } = 1;
        public double RatioValue2 { get; set; } = 1;
        public List<string> AttributeSets { get; } = new List<string>();

        public bool IsAttributeSetPresent(string Name) => AttributeSets.Contains(Name);

        internal Relations3d Owner { get; set; }

        public void Delete() => Owner?.List.Remove(this);

        public override string ToString() => Name;
    }
}
