// Stand-in (CAD host): the material table. A library is a file <materials folder>/<name>.mtl in the
// host's document format (a part document, so that face styles can be added to it) holding one
// "material" record per material and one "matprop" record per material property.
namespace SolidEdgeHost
{
    using System;
    using System.Collections.Generic;
    using System.IO;
    using System.Linq;
    using System.Xml;
    using SEF = SolidEdge.Framework.Interop;

    public partial class MatTable : SEF.MatTable
    {
        private readonly Application application;

        internal MatTable(Application application)
        {
            this.application = application;
        }

        /// <summary>The document material calls without a document argument work on.</summary>
        public object ActiveDocument { get; private set; }

        private string Folder
        {
            get
            {
                object folder = null;
                application.GetGlobalParameter(SEF.ApplicationGlobalConstants.seApplicationGlobalMatTableFolder, ref folder);
                Directory.CreateDirectory((string)folder);
                return (string)folder;
            }
        }

        public void GetMaterialsFolderPath(out string bstrMtlFolderPath) => bstrMtlFolderPath = Folder;

        public void SetMaterialsFolderPath(string bstrMtlFolderPath)
        {
            application.SetGlobalParameter(SEF.ApplicationGlobalConstants.seApplicationGlobalMatTableFolder, bstrMtlFolderPath);
        }

        private string LibraryFile(string name)
        {
            return Path.IsPathRooted(name) ? name : Path.Combine(Folder, Path.GetFileNameWithoutExtension(name) + ".mtl");
        }

        public void CreateNewMaterialLibrary(string bstrLibName)
        {
            string file = LibraryFile(bstrLibName);
            if (File.Exists(file)) throw new IOException("The material library " + bstrLibName + " exists already.");
            WriteLibrary(file, new List<Material>());
        }

        /// <summary>Reads MaterialLibraryFile/MaterialData/Materials/Material (MaterialDirectory, Property Name/Value) into the library.</summary>
        public void ImportMaterialDataFromFile(string bstrXmlFile, string bstrMtlFile)
        {
            var xml = new XmlDocument();
            xml.Load(bstrXmlFile);
            string file = Path.IsPathRooted(bstrMtlFile) ? bstrMtlFile : LibraryFile(Path.GetFileName(bstrMtlFile));
            var materials = File.Exists(file) ? ReadLibrary(file) : new List<Material>();
            foreach (XmlElement element in xml.SelectNodes("//MaterialLibraryFile/MaterialData/Materials/Material"))
            {
                var material = new Material
                {
                    Name = element.GetAttribute("Name"),
                    Directory = (element.SelectSingleNode("MaterialDirectory") as XmlElement)?.GetAttribute("Name") ?? "",
                };
                foreach (XmlElement property in element.SelectNodes("Property"))
                    material.Properties.Add(new KeyValuePair<string, string>(property.GetAttribute("Name"), property.GetAttribute("Value")));
                materials.RemoveAll(m => m.Name == material.Name);
                materials.Add(material);
            }
            WriteLibrary(file, materials);
        }

        public void SetActiveDocument(object pDocument) => ActiveDocument = pDocument;

        private string[] LibraryFiles() => Directory.GetFiles(Folder, "*.mtl").OrderBy(f => f, StringComparer.OrdinalIgnoreCase).ToArray();

        public void GetMaterialLibraryList(out object listOfLibraries, out int numLibraries)
        {
            var names = LibraryFiles().Select(Path.GetFileNameWithoutExtension).ToArray();
            listOfLibraries = names;
            numLibraries = names.Length;
        }

        public void GetMaterialLibraryFileList(out object listOfLibraryFiles, out int numLibraries)
        {
            var files = LibraryFiles();
            listOfLibraryFiles = files;
            numLibraries = files.Length;
        }

        public void GetMaterialListFromLibrary(string bstrLibName, out int numMaterials, out object listOfMaterials)
        {
            var names = ReadLibrary(LibraryFile(bstrLibName)).Select(m => m.Name).ToArray();
            numMaterials = names.Length;
            listOfMaterials = names;
        }

        /// <summary>The materials of every library.</summary>
        public void GetMaterialList(out int plNumMaterials, out object listOfMaterials)
        {
            var names = LibraryFiles().SelectMany(f => ReadLibrary(f)).Select(m => m.Name).Distinct().ToArray();
            plNumMaterials = names.Length;
            listOfMaterials = names;
        }

        public void GetCurrentMaterialName(object pDocument, out string bstrMatName)
        {
            bstrMatName = ((PropertySets)((Document)(pDocument ?? ActiveDocument)).Properties).Set("MechanicalModeling").Get("Material");
        }

        /// <summary>
        /// Writes the material's name and properties into the document's MechanicalModeling properties
        /// (numbers as numbers); its density goes into the part variable PhysicalProperties_Density.
        /// </summary>
        public void ApplyMaterial(object pDocument, string bstrMatName)
        {
            var doc = (Document)(pDocument ?? ActiveDocument);
            var material = LibraryFiles().SelectMany(f => ReadLibrary(f)).FirstOrDefault(m => m.Name == bstrMatName)
                ?? throw new ArgumentException("No library holds the material " + bstrMatName + ".");
            var set = ((PropertySets)doc.Properties).Set("MechanicalModeling");
            set.Put("Material", material.Name);
            foreach (var property in material.Properties)
            {
                bool number = double.TryParse(property.Value, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, out double value);
                if (property.Key == "Density")
                {
                    if (number) ((Variables)doc.Variables).SetSystemValue(PartBase.DensityVariable, value, (int)SEF.UnitTypeConstants.igUnitDensity);
                }
                else
                {
                    set.Put(property.Key, number ? (object)value : property.Value);
                }
            }
            doc.Dirty = true;
        }

        internal static List<Material> ReadLibrary(string file)
        {
            var materials = new List<Material>();
            foreach (var r in DocumentFile.ReadRecords(file))
            {
                if (r[0] == "material") materials.Add(new Material { Name = r[1], Directory = r.Length > 2 ? r[2] : "" });
                else if (r[0] == "matprop") materials.First(m => m.Name == r[1]).Properties.Add(new KeyValuePair<string, string>(r[2], r.Length > 3 ? r[3] : ""));
            }
            return materials;
        }

        private void WriteLibrary(string file, List<Material> materials)
        {
            var doc = File.Exists(file) ? DocumentFile.Load(null, file) : new PartDocument(null, Path.GetFileName(file));
            doc.OtherRecords.RemoveAll(r => r[0] == "material" || r[0] == "matprop");
            foreach (var m in materials)
            {
                doc.OtherRecords.Add(new[] { "material", m.Name, m.Directory });
                foreach (var p in m.Properties) doc.OtherRecords.Add(new[] { "matprop", m.Name, p.Key, p.Value });
            }
            Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(file)));
            DocumentFile.Write(doc, file);
        }

        internal partial class Material
        {
            public string Name { get; set; }
            public string Directory { get; set; }
            public List<KeyValuePair<string, string>> Properties { get; } = new List<KeyValuePair<string, string>>();
        }
    }
}
