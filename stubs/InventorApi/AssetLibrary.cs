// Stand-in (Inventor): material libraries and their assets. A library file (.adsklib) is here a UTF-8
// text file, one record a line, fields separated by tabs, '#' starts a comment line:
//   library  <display name>  <internal name>
//   physical <name>  <display name>                      a physical asset; the values below belong to it
//   float    <name>  <display name>  <number>            (invariant culture)
//   string   <name>  <display name>  <text>
//   material <display name>  <category>  <physical asset name, may be "Library:Name" or empty>
namespace Inventor
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Globalization;
    using System.IO;
    using System.Linq;

    public enum AssetValueTypeEnum
    {
        kAssetValueTypeFloat,
        kAssetValueTypeString,
    }

    public class AssetLibraries : IEnumerable
    {
        private readonly List<AssetLibrary> list = new List<AssetLibrary>();

        public int Count => list.Count;

        /// <summary>By display name, internal name or 1-based index.</summary>
        public AssetLibrary this[object index]
        {
            get
            {
                if (index is int i) return list[i - 1];
                string name = Convert.ToString(index, CultureInfo.InvariantCulture);
                return list.FirstOrDefault(l => l.DisplayName == name || l.InternalName == name)
                    ?? throw new ArgumentException("No asset library \"" + name + "\".");
            }
        }

        /// <summary>Reads the library file; one opened already is handed back.</summary>
        public AssetLibrary Open(string FullFileName)
        {
            string path = Path.GetFullPath(FullFileName);
            var open = list.FirstOrDefault(l => string.Equals(l.LibraryFilename, path, StringComparison.Ordinal));
            if (open != null) return open;
            var library = AssetLibrary.Read(path);
            list.Add(library);
            return library;
        }

        public IEnumerator GetEnumerator() => list.GetEnumerator();
    }

    public class AssetLibrary
    {
        public string DisplayName { get; private set; }
        public string InternalName { get; private set; }
        public string LibraryFilename { get; private set; }
        public Assets<MaterialAsset> MaterialAssets { get; } = new Assets<MaterialAsset>();
        public Assets<Asset> PhysicalAssets { get; } = new Assets<Asset>();

        internal static AssetLibrary Read(string path)
        {
            var library = new AssetLibrary { LibraryFilename = path, DisplayName = Path.GetFileNameWithoutExtension(path), InternalName = "" };
            Asset physical = null;
            int number = 0;
            foreach (string line in File.ReadAllLines(path))
            {
                number++;
                if (line.Trim().Length == 0 || line.TrimStart().StartsWith("#")) continue;
                string[] f = line.Split('\t');
                string Field(int i) => i < f.Length ? f[i] : "";
                switch (f[0])
                {
                    case "library":
                        library.DisplayName = Field(1);
                        library.InternalName = Field(2);
                        break;
                    case "physical":
                        physical = new Asset(Field(1), Field(2), "");
                        library.PhysicalAssets.List.Add(physical);
                        break;
                    case "float":
                    case "string":
                        if (physical == null) throw new InvalidDataException(path + ":" + number + ": a value before any physical asset.");
                        // The text in a string record's fourth field is dropped here: the value
                        // becomes a plain AssetValue of string type that carries no text, unlike
                        // Inventor, where a string value is a StringAssetValue holding its text.
                        physical.Values.Add(f[0] == "float"
                            ? new FloatAssetValue(Field(1), Field(2), double.Parse(Field(3), NumberStyles.Float, CultureInfo.InvariantCulture))
                            : new AssetValue(Field(1), Field(2), AssetValueTypeEnum.kAssetValueTypeString));
                        break;
                    case "material":
                        library.MaterialAssets.List.Add(new MaterialAsset(library, Field(1), Field(2), Field(3)));
                        break;
                    default:
                        throw new InvalidDataException(path + ":" + number + ": unknown record \"" + f[0] + "\".");
                }
            }
            return library;
        }
    }

    /// <summary>Assets of a library: Count, foreach, by name or 1-based index.</summary>
    public class Assets<T> : IEnumerable where T : Asset
    {
        internal List<T> List { get; } = new List<T>();

        public int Count => List.Count;

        public T this[object index]
        {
            get
            {
                if (index is int i) return List[i - 1];
                string name = Convert.ToString(index, CultureInfo.InvariantCulture);
                return List.FirstOrDefault(a => a.Name == name || a.DisplayName == name)
                    ?? throw new ArgumentException("No asset \"" + name + "\".");
            }
        }

        public IEnumerator GetEnumerator() => List.GetEnumerator();
    }

    public class Asset
    {
        internal Asset(string name, string displayName, string categoryName)
        {
            Name = name;
            DisplayName = displayName;
            CategoryName = categoryName;
        }

        internal List<AssetValue> Values { get; } = new List<AssetValue>();

        public string Name { get; }
        public string DisplayName { get; }
        public string CategoryName { get; }
        public int Count => Values.Count;

        /// <summary>1-based.</summary>
        public AssetValue this[int index] => Values[index - 1];
    }

    public class MaterialAsset : Asset
    {
        private readonly AssetLibrary library;
        private readonly string physicalAssetName;

        internal MaterialAsset(AssetLibrary library, string displayName, string categoryName, string physicalAssetName)
            : base(displayName, displayName, categoryName)
        {
            this.library = library;
            this.physicalAssetName = physicalAssetName;
        }

        /// <summary>The library's physical asset of that name, else one of that name without values; none without a name.</summary>
        public Asset PhysicalPropertiesAsset
        {
            get
            {
                if (string.IsNullOrEmpty(physicalAssetName)) throw new InvalidOperationException("The material " + DisplayName + " has no physical asset.");
                return library.PhysicalAssets.List.FirstOrDefault(a => a.Name == physicalAssetName)
                    ?? new Asset(physicalAssetName, physicalAssetName, "");
            }
        }
    }

    public class AssetValue
    {
        internal AssetValue(string name, string displayName, AssetValueTypeEnum type)
        {
            Name = name;
            DisplayName = displayName;
            ValueType = type;
        }

        public string Name { get; }
        public string DisplayName { get; }
        public AssetValueTypeEnum ValueType { get; }
    }

    public class FloatAssetValue : AssetValue
    {
        internal FloatAssetValue(string name, string displayName, double value)
            : base(name, displayName, AssetValueTypeEnum.kAssetValueTypeFloat)
        {
            Value = value;
        }

        public double Value { get; set; }
    }
}
