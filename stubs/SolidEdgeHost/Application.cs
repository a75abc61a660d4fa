// Stand-in (CAD host): the host application object. Constructing one makes it the running instance
// that the running-object look-ups (Activation.GetActiveObject, the VB GetObject module in
// stubs/RunningObjects) hand out; Quit ends that. Documents are kept in memory.
namespace SolidEdgeHost
{
    using System;
    using System.Collections.Generic;
    using System.IO;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;
    using SEF = SolidEdge.Framework.Interop;

    /// <summary>Environment category ids the host hands to OnConnectToEnvironment, as the add-ins compare them.</summary>
    public static partial class EnvironmentCatIds
    {
        public const string Application = "{26618394-09D6-11d1-BA07-080036230602}";
        public const string Part = "{26618396-09D6-11D1-BA07-080036230602}";
        public const string Assembly = "{26618395-09D6-11D1-BA07-080036230602}";
        public const string Draft = "{08244193-B78D-11d2-9216-00C04F79BE98}";
        /// <summary>No caller names the sheet-metal id; this one is the stand-in's own.</summary>
        public const string SheetMetal = "{5B2C6E61-3D7A-4B4E-9F0B-6A1C2D3E4F50}";

        public static string For(SEF.DocumentTypeConstants type)
        {
            switch (type)
            {
                case SEF.DocumentTypeConstants.igPartDocument:
                case SEF.DocumentTypeConstants.igSyncPartDocument:
                    return Part;
                case SEF.DocumentTypeConstants.igSheetMetalDocument:
                case SEF.DocumentTypeConstants.igSyncSheetMetalDocument:
                    return SheetMetal;
                case SEF.DocumentTypeConstants.igAssemblyDocument:
                case SEF.DocumentTypeConstants.igSyncAssemblyDocument:
                    return Assembly;
                case SEF.DocumentTypeConstants.igDraftDocument:
                    return Draft;
                default:
                    return Application;
            }
        }
    }

    [ComVisible(true)]
    [ProgId("SolidEdge.Application")]
    public partial class Application : SEF.Application, IConnectionPointContainer
    {
        private static Application running;
        private readonly Dictionary<SEF.ApplicationGlobalConstants, object> globals = new Dictionary<SEF.ApplicationGlobalConstants, object>();
        private MatTable matTable;

        public Application()
        {
            ConnectionPoints = new ConnectionPoints();
            Documents = new Documents(this);
            AddIns = new AddIns(this);
            InstallFolder = AppDomain.CurrentDomain.BaseDirectory;
            if (!InstallFolder.EndsWith(Path.DirectorySeparatorChar.ToString())) InstallFolder += Path.DirectorySeparatorChar;
            globals[SEF.ApplicationGlobalConstants.seApplicationGlobalDefaultUserLangID] = 1033;
            globals[SEF.ApplicationGlobalConstants.seApplicationGlobalStartEnvironmentSyncOrOrdered] = 0;
            globals[SEF.ApplicationGlobalConstants.seApplicationGlobalOpenAsReadOnly3DFile] = false;
            globals[SEF.ApplicationGlobalConstants.seApplicationGlobalOpenAsReadOnly3DFile_IndirectFiles] = false;
            globals[SEF.ApplicationGlobalConstants.seApplicationGlobalSessionDraftOpenInactive] = false;
            globals[SEF.ApplicationGlobalConstants.seApplicationGlobalOfflineMode] = false;
            globals[SEF.ApplicationGlobalConstants.seApplicationGlobalMatTableFolder] = Path.Combine(InstallFolder, "Materials");
            globals[SEF.ApplicationGlobalConstants.seApplicationGlobalHoleSizeFile] = Path.Combine(InstallFolder, "Preferences", "Holes.txt");
            lock (typeof(Application)) running = this;
        }

        /// <summary>The running instance (the last one constructed and not quit), or null.</summary>
        public static Application Running
        {
            get { lock (typeof(Application)) return running; }
        }

        /// <summary>Folder the host counts as its installation (the output folder); ends with a separator.</summary>
        public string InstallFolder { get; set; }

        public ConnectionPoints ConnectionPoints { get; }

        /// <summary>Raised (for the host window) when the active document or the document list changes.</summary>
        public event EventHandler DocumentsChanged;

        internal void OnDocumentsChanged() => DocumentsChanged?.Invoke(this, EventArgs.Empty);

        public SEF.Documents Documents { get; }
        public SEF.AddIns AddIns { get; }

        public object ActiveDocument => ((Documents)Documents).Active;

        public SEF.DocumentTypeConstants ActiveDocumentType =>
            ((Documents)Documents).Active?.Type ?? SEF.DocumentTypeConstants.igUnknownDocument;

        public string ActiveEnvironment => new Environment(EnvironmentCatIds.For(ActiveDocumentType)).Name;

        public SEF.SelectSet ActiveSelectSet => ((Documents)Documents).Active?.SelectSet;

        public object ActiveWindow => ((Documents)Documents).Active?.Window;

        public SEF.Windows Windows
        {
            get
            {
                var windows = new Windows();
                foreach (Document doc in (Documents)Documents) windows.List.Add(doc.Window);
                return windows;
            }
        }

        public SEF.Environments Environments
        {
            get
            {
                var list = new Environments();
                foreach (var id in new[] { EnvironmentCatIds.Application, EnvironmentCatIds.Part, EnvironmentCatIds.SheetMetal, EnvironmentCatIds.Assembly, EnvironmentCatIds.Draft })
                    list.List.Add(new Environment(id));
                return list;
            }
        }

        public bool Visible { get; set; }
        public bool DisplayAlerts { get; set; } = true;
        public bool DelayCompute { get; set; }
        public bool ScreenUpdating { get; set; } = true;
        public bool Interactive { get; set; } = true;
        public string StatusBar { get; set; } = "";
        /// <summary>The host release the add-ins are written for (002 enables itself from major 222 on, then checks its licence).</summary>
        public string Version => "222.0";
        public string Name => "CAD host stand-in";
        public string RegistryPath => @"SOFTWARE\SolidEdgeHost";

        /// <summary>Handle of the host's main window (0 without one).</summary>
        public int hWnd { get; set; }

        public void Quit()
        {
            ConnectionPoints.Raise<SEF.ISEApplicationEvents>(s => s.BeforeQuit());
            ((AddIns)AddIns).DisconnectAll(SEF.SeDisconnectMode.seDisconnectAtShutdown);
            ((Documents)Documents).CloseAll();
            lock (typeof(Application)) if (running == this) running = null;
        }

        /// <summary>
        /// Does nothing in this stub, unlike the host, whose DoIdle has it carry out its pending
        /// idle-time processing.
        /// </summary>
        public void DoIdle()
        {
        }

        /// <summary>Runs an add-in command by its id (the host's own command ids are not stood in for).</summary>
        public void StartCommand(object CommandID)
        {
            ((AddIns)AddIns).RunCommand(Convert.ToInt32(CommandID));
        }

        public void GetGlobalParameter(SEF.ApplicationGlobalConstants Parameter, ref object Value)
        {
            if (globals.TryGetValue(Parameter, out var v)) Value = v;
        }

        public void SetGlobalParameter(SEF.ApplicationGlobalConstants Parameter, object Value)
        {
            globals[Parameter] = Value;
        }

        public SEF.MatTable GetMaterialTable()
        {
            return matTable ?? (matTable = new MatTable(this));
        }

        public void FindConnectionPoint(ref Guid riid, out IConnectionPoint ppCP) => ConnectionPoints.FindConnectionPoint(ref riid, out ppCP);

        public void EnumConnectionPoints(out IEnumConnectionPoints ppEnum) => ConnectionPoints.EnumConnectionPoints(out ppEnum);
    }

    public partial class Environment : SEF.Environment
    {
        public Environment(string catid)
        {
            CATID = catid;
        }

        public string CATID { get; }

        public string Name
        {
            get
            {
                switch (CATID)
                {
                    case EnvironmentCatIds.Part: return "Part";
                    case EnvironmentCatIds.SheetMetal: return "SheetMetal";
                    case EnvironmentCatIds.Assembly: return "Assembly";
                    case EnvironmentCatIds.Draft: return "Detail";
                    default: return "Application";
                }
            }
        }
    }
}
