// Stand-in (CAD host): the in-memory documents (part, sheet metal, assembly, draft) with what every
// document has: variables, property sets, units, selection, window, face styles. Saved and opened as
// plain text by DocumentFile.
namespace SolidEdgeHost
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.IO;
    using System.Linq;
    using SEF = SolidEdge.Framework.Interop;

    public abstract partial class Document : SEF.SolidEdgeDocument
    {
        private readonly Application application;
        private string fullName = "";
        private string name;

        protected Document(Application application, string name)
        {
            this.application = application;
            this.name = name;
            Variables = new Variables(this);
            Properties = new PropertySets();
            UnitsOfMeasure = new UnitsOfMeasure();
            SelectSet = new SelectSet();
            FaceStylesList = new FaceStyles();
            Window = CreateWindow();
        }

        /// <summary>The file extension documents of this kind are saved with.</summary>
        public abstract string Extension { get; }

        /// <summary>The ProgId Documents.Add takes for this kind.</summary>
        public abstract string ProgId { get; }

        public abstract SEF.DocumentTypeConstants Type { get; }

        public SEF.Application Application => application;

        internal Application Host => application;

        public string Name => name;

        /// <summary>The file the document was opened from or saved to; empty while it has none.</summary>
        public string FullName => fullName;

        public string Path => string.IsNullOrEmpty(fullName) ? "" : System.IO.Path.GetDirectoryName(fullName);

        public bool ReadOnly { get; internal set; }

        public bool Dirty { get; set; }

        public SEF.Variables Variables { get; }

        public SEF.PropertySets Properties { get; }

        public SEF.SummaryInfo SummaryInfo => new SummaryInfo((PropertySets)Properties);

        public SEF.UnitsOfMeasure UnitsOfMeasure { get; }

        public SEF.SelectSet SelectSet { get; }

        public SEF.Windows Windows
        {
            get
            {
                var windows = new Windows();
                windows.List.Add(Window);
                return windows;
            }
        }

        public SEF.FaceStyles FaceStyles => FaceStylesList;

        public FaceStyles FaceStylesList { get; }

        /// <summary>The document's one window.</summary>
        public Window Window { get; }

        protected virtual Window CreateWindow() => new Window(this);

        /// <summary>Names of the attribute sets put on the document (kept and saved as names only).</summary>
        public List<string> AttributeSetNames { get; } = new List<string>();

        /// <summary>Records of the file that the document kind does not read, written back as they came (e.g. materials of a library).</summary>
        public List<string[]> OtherRecords { get; } = new List<string[]>();

        public void Activate()
        {
            ((Documents)application?.Documents)?.Activate(this);
        }

        public void Save()
        {
            if (string.IsNullOrEmpty(fullName) && application != null && application.DisplayAlerts) SetFile(application.SaveAsPrompt(this));
            if (string.IsNullOrEmpty(fullName)) throw new InvalidOperationException("The document " + name + " has no file yet; use SaveAs.");
            if (ReadOnly) throw new UnauthorizedAccessException("The document " + name + " is open read-only.");
            application?.ConnectionPoints.Raise<SEF.ISEApplicationEvents>(s => s.BeforeDocumentSave(this));
            DocumentFile.Write(this, fullName);
            Dirty = false;
            application?.ConnectionPoints.Raise<SEF.ISEApplicationEvents>(s => s.AfterDocumentSave(this));
        }

        public void SaveAs(string NewName, object IsATemplate = null, object FileFormat = null, object ReadOnlyEnforced = null, object ReadOnlyRecommended = null, object NewStatus = null, object CreateBackup = null, object UpdateLinkInContainer = null, object UpdateAllLinksInContainer = null)
        {
            SetFile(System.IO.Path.GetFullPath(NewName));
            ReadOnly = false;
            Save();
            application?.OnDocumentsChanged();
        }

        public void Close(object SaveChanges = null, object FileName = null, object RouteWorkbook = null)
        {
            if (FileName is string file && file.Length > 0) SetFile(System.IO.Path.GetFullPath(file));
            if (SaveChanges is bool save && save && !ReadOnly)
            {
                if (string.IsNullOrEmpty(fullName)) throw new InvalidOperationException("The document " + name + " has no file to be saved to.");
                Save();
            }
            ((Documents)application?.Documents)?.Remove(this);
        }

        internal void SetName(string newName) => name = newName;

        internal void SetFile(string path)
        {
            fullName = path;
            name = System.IO.Path.GetFileName(path);
        }

        public override string ToString() => name;
    }

    public partial class Window : SEF.Window
    {
        private readonly Document document;

        public Window(Document document)
        {
            this.document = document;
            View = new View();
        }

        public string Caption
        {
            get => document.Name;
            set { }
        }

        public object View { get; }

        public object Document => document;

        public int WindowState { get; set; }

        public int hWnd => document.Host?.hWnd ?? 0;
    }

    public partial class View : SEF.View
    {
        /// <summary>How many times the view was fitted (the stand-in draws no model).</summary>
        public int FitCount { get; private set; }

        /// <summary>
        /// Only counts the call, unlike Solid Edge, where Fit zooms the view so that the whole
        /// model is shown.
        /// </summary>
        public void Fit() => FitCount++;

        /// <summary>
        /// Does nothing, unlike Solid Edge, where Update redraws the view.
        /// </summary>
        public void Update()
        {
        }

        public SEF.SeRenderModeType RenderModeType { get; set; } = SEF.SeRenderModeType.seRenderModeSmoothVHL;
    }

    public partial class Windows : SEF.Windows
    {
        public List<object> List { get; } = new List<object>();

        public int Count => List.Count;

        public object Item(object Index) => Collection.Get(List, Index, w => ((Window)w).Caption);


        [System.Runtime.CompilerServices.IndexerName("Default")]

        public object this[object Index] => Item(Index);

        public IEnumerator GetEnumerator() => List.GetEnumerator();
    }

    public partial class Environments : SEF.Environments
    {
        public List<Environment> List { get; } = new List<Environment>();

        public int Count => List.Count;

        public object Item(object Index) => Collection.Get(List, Index, e => e.Name);


        [System.Runtime.CompilerServices.IndexerName("Default")]

        public object this[object Index] => Item(Index);

        public IEnumerator GetEnumerator() => List.GetEnumerator();
    }

    /// <summary>Item look-up shared by the collections: 1-based index or name.</summary>
    internal static class Collection
    {
        public static T Get<T>(IList<T> list, object index, Func<T, string> name)
        {
            if (index is string s)
            {
                foreach (var item in list)
                    if (string.Equals(name(item), s, StringComparison.OrdinalIgnoreCase)) return item;
                throw new ArgumentException("No item named \"" + s + "\".");
            }
            int i = Convert.ToInt32(index);
            if (i < 1 || i > list.Count) throw new ArgumentOutOfRangeException(nameof(index), i, "The collection has " + list.Count + " items.");
            return list[i - 1];
        }
    }
}
