// Stand-in (CAD host): the open documents of the host, with the active one.
namespace SolidEdgeHost
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.IO;
    using System.Linq;
    using SEF = SolidEdge.Framework.Interop;

    public partial class Documents : SEF.Documents
    {
        private readonly Application application;
        private readonly List<Document> list = new List<Document>();
        private readonly Dictionary<string, int> counters = new Dictionary<string, int>();
        /// <summary>The documents of placed files: one a file, shared by its occurrences and handed out again by Open.</summary>
        private readonly List<Document> placed = new List<Document>();

        internal Documents(Application application)
        {
            this.application = application;
        }

        /// <summary>The active document, or null when none is open.</summary>
        public Document Active { get; private set; }

        public int Count => list.Count;

        public object Application => application;

        public object Item(object Index) => Collection.Get(list, Index, d => d.Name);


        [System.Runtime.CompilerServices.IndexerName("Default")]

        public object this[object Index] => Item(Index);

        public IEnumerator GetEnumerator() => list.ToList().GetEnumerator();

        /// <summary>A new document of the kind the ProgId names, filled from the template file when one is given.</summary>
        public object Add(string ProgID = null, object TemplateDoc = null)
        {
            var doc = Create(application, string.IsNullOrEmpty(ProgID) ? "SolidEdge.PartDocument" : ProgID);
            string prefix = doc.GetType().Name.Replace("Document", "");
            counters.TryGetValue(prefix, out int n);
            counters[prefix] = ++n;
            doc.SetName(prefix + n);
            if (TemplateDoc is string template && template.Length > 0)
            {
                DocumentFile.Read(doc, ResolveTemplate(template));
            }
            list.Add(doc);
            application.ConnectionPoints.Raise<SEF.ISEApplicationEvents>(s => s.AfterNewDocumentOpen(doc));
            Activate(doc);
            return doc;
        }

        /// <summary>
        /// Opens a document saved by the host. Text after a line break in the name holds open options;
        /// one containing "ReadOnly" opens the document read-only. A document already open is activated;
        /// a placed file opens as the document its occurrences show.
        /// </summary>
        public object Open(string Filename, object DocRelationAutoServer = null, object AltPath = null, object RecognizeFeaturesIfPartTemplate = null, object RevisionRuleOption = null, object StopFileOpenIfRevisionRuleNotApplicable = null)
        {
            string[] parts = (Filename ?? "").Split('\n');
            string path = System.IO.Path.GetFullPath(parts[0]);
            var open = list.FirstOrDefault(d => string.Equals(d.FullName, path, StringComparison.OrdinalIgnoreCase));
            if (open != null)
            {
                Activate(open);
                return open;
            }
            var doc = placed.FirstOrDefault(d => string.Equals(d.FullName, path, StringComparison.OrdinalIgnoreCase)) ?? DocumentFile.Load(application, path);
            doc.ReadOnly = parts.Skip(1).Any(o => o.IndexOf("ReadOnly", StringComparison.OrdinalIgnoreCase) >= 0);
            list.Add(doc);
            application.ConnectionPoints.Raise<SEF.ISEApplicationEvents>(s => s.AfterDocumentOpen(doc));
            Activate(doc);
            return doc;
        }

        /// <summary>The document of a placed file: the open one, the one its occurrences already have, else read from the file (null when there is none).</summary>
        internal Document Placed(string path)
        {
            Func<Document, bool> same = d => string.Equals(d.FullName, path, StringComparison.OrdinalIgnoreCase);
            var doc = list.FirstOrDefault(same) ?? placed.FirstOrDefault(same) ?? (File.Exists(path) ? DocumentFile.Load(application, path) : null);
            if (doc != null && !placed.Contains(doc)) placed.Add(doc);
            return doc;
        }

        /// <summary>Closes every document without saving.</summary>
        public void Close() => CloseAll();

        public void CloseDocument(string Filename, object SaveChanges = null, object FileName2 = null, object RouteWorkbook = null)
        {
            string path = System.IO.Path.GetFullPath(Filename);
            var doc = list.FirstOrDefault(d => string.Equals(d.FullName, path, StringComparison.OrdinalIgnoreCase));
            if (doc == null) throw new ArgumentException("The document " + Filename + " is not open.");
            doc.Close(SaveChanges, FileName2, RouteWorkbook);
        }

        internal void CloseAll()
        {
            foreach (var doc in list.ToList()) Remove(doc);
        }

        internal void Activate(Document doc)
        {
            if (Active == doc) return;
            Active = doc;
            application.ConnectionPoints.Raise<SEF.ISEApplicationEvents>(s => s.AfterActiveDocumentChange(doc));
            application.OnDocumentsChanged();
        }

        internal void Remove(Document doc)
        {
            if (!list.Contains(doc)) return;
            application.ConnectionPoints.Raise<SEF.ISEApplicationEvents>(s => s.BeforeDocumentClose(doc));
            list.Remove(doc);
            if (Active == doc)
            {
                Active = list.LastOrDefault();
                if (Active != null) application.ConnectionPoints.Raise<SEF.ISEApplicationEvents>(s => s.AfterActiveDocumentChange(Active));
            }
            application.OnDocumentsChanged();
        }

        /// <summary>A template named without a folder is looked for beside the host (the output folder).</summary>
        private string ResolveTemplate(string template)
        {
            if (File.Exists(template)) return template;
            template = template.Replace('\\', System.IO.Path.DirectorySeparatorChar);
            if (File.Exists(template)) return template;
            string beside = System.IO.Path.Combine(application.InstallFolder, System.IO.Path.GetFileName(template));
            if (File.Exists(beside)) return beside;
            beside = System.IO.Path.Combine(application.InstallFolder, "Templates", System.IO.Path.GetFileName(template));
            if (File.Exists(beside)) return beside;
            throw new FileNotFoundException("Template not found.", template);
        }

        /// <summary>An empty document of the kind a ProgId or a saved kind name names.</summary>
        internal static Document Create(Application application, string kind)
        {
            switch (kind.ToLowerInvariant().Replace("solidedge.", ""))
            {
                case "partdocument":
                case "part":
                    return new PartDocument(application, "");
                case "sheetmetaldocument":
                case "sheetmetal":
                    return new SheetMetalDocument(application, "");
                case "assemblydocument":
                case "assembly":
                    return new AssemblyDocument(application, "");
                case "draftdocument":
                case "draft":
                    return new DraftDocument(application, "");
                default:
                    throw new ArgumentException("The host has no document kind \"" + kind + "\".");
            }
        }
    }
}
