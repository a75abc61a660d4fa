// Stand-in (CAD host): the host's file format: plain text, one record a line, fields split by tabs
// (tab, line break and backslash escaped). Records: kind, unit, variable, property, attributeset,
// facestyle, refplane, model, feature, occurrence, relation, sheet, content, and any other record
// kept as it is (e.g. the material records of a material library).
namespace SolidEdgeHost
{
    using System;
    using System.Collections.Generic;
    using System.Globalization;
    using System.IO;
    using System.Linq;
    using System.Text;

    public static partial class DocumentFile
    {
        public const string Header = "# CAD host stand-in document";

        private static readonly CultureInfo Inv = CultureInfo.InvariantCulture;

        /// <summary>Reads a saved document (kind from the file) as a document of <paramref name="application"/>, not yet in its list.</summary>
        public static Document Load(Application application, string path)
        {
            var records = ReadRecords(path);
            var kind = records.FirstOrDefault(r => r[0] == "kind")?.ElementAtOrDefault(1) ?? "Part";
            var doc = Documents.Create(application, kind);
            Fill(doc, records, Path.GetDirectoryName(Path.GetFullPath(path)));
            doc.SetFile(Path.GetFullPath(path));
            doc.Dirty = false;
            return doc;
        }

        /// <summary>Fills a document from a file (a template) without taking its file name.</summary>
        public static void Read(Document doc, string path)
        {
            Fill(doc, ReadRecords(path), Path.GetDirectoryName(Path.GetFullPath(path)));
        }

        /// <summary>
        /// Writes plain text with Header as its first line, while Solid Edge stores part, assembly
        /// and draft documents as binary compound files; so a file written here is not a Solid Edge
        /// file, and ReadRecords refuses any file, a real Solid Edge document included, whose first
        /// line is not Header.
        /// </summary>
        public static void Write(Document doc, string path)
        {
            string folder = Path.GetDirectoryName(Path.GetFullPath(path));
            var lines = new List<string> { Header };
            void Add(params object[] fields) => lines.Add(string.Join("\t", fields.Select(f => Escape(Format(f)))));

            Add("kind", doc.GetType().Name.Replace("Document", ""));
            foreach (UnitOfMeasure u in (UnitsOfMeasure)doc.UnitsOfMeasure) Add("unit", u.Type, u.Units, u.Precision);
            foreach (var v in ((Variables)doc.Variables).List) Add("variable", v.Name, v.UnitsType, v.Value, v.Formula);
            foreach (var set in ((PropertySets)doc.Properties).List)
                foreach (var p in set.List) Add("property", set.Name, p.Name, TypeCode(p.Value), p.Value);
            foreach (var a in doc.AttributeSetNames) Add("attributeset", a);
            foreach (var f in doc.FaceStylesList.List) Add("facestyle", f.StyleName, f.AmbientRed, f.AmbientGreen, f.AmbientBlue, f.DiffuseRed, f.DiffuseGreen, f.DiffuseBlue, f.Opacity);
            if (doc is PartBase part)
            {
                foreach (var p in part.RefPlaneList.List) Add("refplane", p.Name, p.Visible);
                foreach (var m in part.ModelList.List)
                {
                    Add("model", m.Name);
                    foreach (var f in m.List) Add("feature", m.Name, f.Kind, f.Name, f.SystemName, f.Suppress);
                }
            }
            if (doc is AssemblyDocument asm)
            {
                foreach (var o in asm.OccurrenceList.List)
                    Add("occurrence", o.Name, Relative(folder, o.OccurrenceFileName), string.Join(" ", o.Transform.Select(t => t.ToString("R", Inv))), o.Visible, o.Key);
                foreach (var r in asm.RelationList.List)
                    Add("relation", r.Name, r.Kind, r.Occurrence1, r.Occurrence2, r.RatioValue1, r.RatioValue2, r.Offset, r.Suppress, string.Join(",", r.AttributeSets));
            }
            if (doc is DraftDocument draft)
            {
                Add("version", ((Application)doc.Application)?.Version ?? "");
                foreach (var g in draft.SheetGroupList.List)
                    foreach (var s in g.SheetList.List)
                    {
                        Add("sheet", g.Name, s.Name, s.SheetSetup.SheetWidth, s.SheetSetup.SheetHeight);
                        foreach (var c in s.Content) Add("content", s.Name, c);
                    }
            }
            foreach (var other in doc.OtherRecords) Add(other.Cast<object>().ToArray());
            File.WriteAllLines(path, lines, new UTF8Encoding(false));
        }

        private static void Fill(Document doc, List<string[]> records, string folder)
        {
            var variables = (Variables)doc.Variables;
            var sets = (PropertySets)doc.Properties;
            var part = doc as PartBase;
            var asm = doc as AssemblyDocument;
            var draft = doc as DraftDocument;
            if (part != null && records.Any(r => r[0] == "refplane")) part.RefPlaneList.List.Clear();
            if (draft != null && records.Any(r => r[0] == "sheet")) foreach (var g in draft.SheetGroupList.List) g.SheetList.List.Clear();
            foreach (var r in records)
            {
                string F(int i) => i < r.Length ? r[i] : "";
                double D(int i) => double.Parse(F(i), Inv);
                bool B(int i) => bool.Parse(F(i));
                switch (r[0])
                {
                    case "kind":
                        break;
                    case "unit":
                        var unit = ((UnitsOfMeasure)doc.UnitsOfMeasure).Of(int.Parse(F(1), Inv));
                        if (unit != null)
                        {
                            unit.Units = int.Parse(F(2), Inv);
                            unit.Precision = int.Parse(F(3), Inv);
                        }
                        break;
                    case "variable":
                        var v = variables.Find(F(1));
                        if (v == null)
                        {
                            v = new Variable(variables, F(1), int.Parse(F(2), Inv));
                            variables.List.Add(v);
                        }
                        v.UnitsType = int.Parse(F(2), Inv);
                        v.Restore(F(4), D(3));
                        break;
                    case "property":
                        var set = sets.List.FirstOrDefault(s => s.Name == F(1));
                        if (set == null)
                        {
                            set = new Properties(F(1));
                            sets.List.Add(set);
                        }
                        set.Put(F(2), Parse(F(3), F(4)));
                        break;
                    case "attributeset":
                        doc.AttributeSetNames.Add(F(1));
                        break;
                    case "facestyle":
                        var style = doc.FaceStylesList.List.FirstOrDefault(f => f.StyleName == F(1));
                        if (style == null)
                        {
                            style = new FaceStyle { StyleName = F(1) };
                            doc.FaceStylesList.List.Add(style);
                        }
                        style.AmbientRed = D(2); style.AmbientGreen = D(3); style.AmbientBlue = D(4);
                        style.DiffuseRed = D(5); style.DiffuseGreen = D(6); style.DiffuseBlue = D(7);
                        style.Opacity = D(8);
                        break;
                    case "refplane" when part != null:
                        part.RefPlaneList.List.Add(new RefPlane { Name = F(1), Visible = B(2) });
                        break;
                    case "model" when part != null:
                        Model(part, F(1));
                        break;
                    case "feature" when part != null:
                        Model(part, F(1)).AddFeature(F(2), F(3), F(4)).Suppress = B(5);
                        break;
                    case "occurrence" when asm != null:
                        var o = asm.OccurrenceList.Add(F(1), Path.GetFullPath(Path.Combine(folder, F(2))));
                        o.Transform = F(3).Split(' ').Select(t => double.Parse(t, Inv)).ToArray();
                        o.Visible = B(4);
                        if (F(5).Length > 0) o.Key = F(5);
                        break;
                    case "relation" when asm != null:
                        var rel = asm.RelationList.Add(F(2), F(3), F(4));
                        rel.Name = F(1);
                        rel.RatioValue1 = D(5); rel.RatioValue2 = D(6); rel.Offset = D(7); rel.Suppress = B(8);
                        rel.AttributeSets.AddRange(F(9).Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries));
                        break;
                    case "version" when draft != null:
                        draft.LastSavedVersion = F(1);
                        break;
                    case "sheet" when draft != null:
                        var group = draft.SheetGroupList.List.FirstOrDefault(g => g.Name == F(1));
                        if (group == null)
                        {
                            group = new SheetGroup(F(1));
                            draft.SheetGroupList.List.Add(group);
                        }
                        var sheet = (Sheet)group.SheetList.AddSheet(F(2));
                        sheet.SheetSetup.SheetWidth = D(3);
                        sheet.SheetSetup.SheetHeight = D(4);
                        break;
                    case "content" when draft != null:
                        draft.SheetGroupList.List.SelectMany(g => g.SheetList.List).First(s => s.Name == F(1)).Content.Add(F(2));
                        break;
                    default:
                        doc.OtherRecords.Add(r);
                        break;
                }
            }
            if (draft != null)
            {
                var window = (SheetWindow)doc.Window;
                window.ActiveSheet = draft.SheetGroupList.List.SelectMany(g => g.SheetList.List).FirstOrDefault();
            }
        }

        private static Model Model(PartBase part, string name)
        {
            var model = part.ModelList.List.FirstOrDefault(m => m.Name == name);
            if (model == null)
            {
                model = new Model(name);
                part.ModelList.List.Add(model);
            }
            return model;
        }

        /// <summary>The records of a host file (fields unescaped); other files are refused.</summary>
        public static List<string[]> ReadRecords(string path)
        {
            var lines = File.ReadAllLines(path, Encoding.UTF8);
            if (lines.Length == 0 || lines[0] != Header) throw new InvalidDataException(path + " is not a file of the CAD host stand-in.");
            return lines.Skip(1).Where(l => l.Length > 0 && !l.StartsWith("#")).Select(l => l.Split('\t').Select(Unescape).ToArray()).ToList();
        }

        private static string Relative(string folder, string file)
        {
            string prefix = folder.EndsWith(Path.DirectorySeparatorChar.ToString()) ? folder : folder + Path.DirectorySeparatorChar;
            return file.StartsWith(prefix, StringComparison.Ordinal) ? file.Substring(prefix.Length) : file;
        }

        private static string TypeCode(object value)
        {
            switch (value)
            {
                case null: return "s";
                case bool _: return "b";
                case int _: return "i";
                case double _:
                case float _:
                case decimal _: return "d";
                case DateTime _: return "t";
                default: return "s";
            }
        }

        private static object Parse(string type, string text)
        {
            switch (type)
            {
                case "b": return bool.Parse(text);
                case "i": return int.Parse(text, Inv);
                case "d": return double.Parse(text, Inv);
                case "t": return DateTime.Parse(text, Inv, DateTimeStyles.RoundtripKind);
                default: return text;
            }
        }

        private static string Format(object value)
        {
            switch (value)
            {
                case null: return "";
                case double d: return d.ToString("R", Inv);
                case float f: return ((double)f).ToString("R", Inv);
                case DateTime t: return t.ToString("o", Inv);
                case IFormattable x: return x.ToString(null, Inv);
                default: return value.ToString();
            }
        }

        public static string Escape(string s) => s.Replace("\\", "\\\\").Replace("\t", "\\t").Replace("\n", "\\n").Replace("\r", "\\r");

        public static string Unescape(string s)
        {
            var sb = new StringBuilder(s.Length);
            for (int i = 0; i < s.Length; i++)
            {
                if (s[i] == '\\' && i + 1 < s.Length)
                {
                    char c = s[++i];
                    sb.Append(c == 't' ? '\t' : c == 'n' ? '\n' : c == 'r' ? '\r' : c);
                }
                else sb.Append(s[i]);
            }
            return sb.ToString();
        }
    }
}
